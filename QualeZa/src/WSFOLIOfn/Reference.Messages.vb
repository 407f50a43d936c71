' Defines the request and response objects exchanged with an XML web service, and the pieces used
' to receive its replies asynchronously. Each request class is filled in by the caller and turned
' into XML by XmlSerializer. The matching response class is rebuilt from the reply XML, and the
' attributes on each property decide element names, wrappers, XML attributes and schema types.
' When an asynchronous call finishes, its raw reply objects arrive as an Object array in one of
' the CompletedEventArgs classes. That class's Result property rethrows any failure and casts the
' first slot to the response type, while the two enums list the only names the serializer accepts
' for their fields.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WSFOLIOfn
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class instrumentAmountWeightedModel
        Inherits modelType
        
        ''' <summary>
        ''' Kept as the array the serializer builds. It is written as a targetWeights wrapper
        ''' holding one targetWeight child per entry, after the members inherited from modelType,
        ''' and the wrapper is left out entirely when this is Nothing.
        ''' </summary>
        Private targetWeightsField() As instrumentTargetWeight
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("targetWeight", IsNullable:=false)>  _
        Public Property targetWeights() As instrumentTargetWeight()
            Get
                ' Hands back the stored array itself, so editing an element of the returned array
                ' edits this model as well.
                Return Me.targetWeightsField
            End Get
            Set
                ' Stores the caller's array reference without copying it. Because IsNullable is
                ' False, a Nothing entry in the array is skipped on output rather than written as
                ' a nil targetWeight element.
                Me.targetWeightsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws-test")>  _
    Public Class newMemberRequest
        
        ''' <summary>
        ''' The serializer writes this request's five properties as child elements in the order they
        ''' are declared, so moving a property changes the XML sent. DataType token only sets the
        ''' declared schema type; the field stores whatever string is assigned.
        ''' </summary>
        Private loginIdField As String
        
        ''' <summary>
        ''' Token-typed like loginId and sent as ordinary element text in the request body. Because
        ''' of the Serializable attribute, binary serialization of this object also includes this
        ''' field.
        ''' </summary>
        Private passwordField As String
        
        ''' <summary>
        ''' Nested object written as an identity child element; when left Nothing, the element is
        ''' omitted rather than sent empty.
        ''' </summary>
        Private identityField As newPersonIdentity
        
        ''' <summary>
        ''' Follows the same rule as identity: a Nothing address produces no homeAddress element in
        ''' the request.
        ''' </summary>
        Private homeAddressField As address
        
        ''' <summary>
        ''' Written as a contactInfo child element after homeAddress, following declaration order;
        ''' Nothing omits it.
        ''' </summary>
        Private contactInfoField As contactInfo
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property loginId() As String
            Get
                Return Me.loginIdField
            End Get
            Set
                ' Plain assignment with no trimming or validation. A Nothing login id simply
                ' leaves the loginId element out of the request.
                Me.loginIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property identity() As newPersonIdentity
            Get
                Return Me.identityField
            End Get
            Set
                Me.identityField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property homeAddress() As address
            Get
                Return Me.homeAddressField
            End Get
            Set
                Me.homeAddressField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property contactInfo() As contactInfo
            Get
                Return Me.contactInfoField
            End Get
            Set
                Me.contactInfoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws-test")>  _
    Public Class newMemberResponse
        
        ''' <summary>
        ''' Set only by deserializing the reply. If the reply carries no member element, the
        ''' property stays Nothing, so callers should test it before use.
        ''' </summary>
        Private memberField As member
        
        '''<remarks/>
        Public Property member() As member
            Get
                Return Me.memberField
            End Get
            Set
                Me.memberField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class modifyModelWeightsRequest
        
        ''' <summary>
        ''' Identifies which model the new weights apply to. It is written as a token-typed
        ''' modelNumber element, and omitted when Nothing.
        ''' </summary>
        Private modelNumberField As String
        
        ''' <summary>
        ''' Uses the same targetWeights wrapper and targetWeight item names as
        ''' instrumentAmountWeightedModel. An array read from a model can therefore be assigned here
        ''' and serializes the same way.
        ''' </summary>
        Private targetWeightsField() As instrumentTargetWeight
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property modelNumber() As String
            Get
                Return Me.modelNumberField
            End Get
            Set
                Me.modelNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("targetWeight", IsNullable:=false)>  _
        Public Property targetWeights() As instrumentTargetWeight()
            Get
                Return Me.targetWeightsField
            End Get
            Set
                ' Nothing leaves out the whole targetWeights wrapper, while an empty array still
                ' writes an empty wrapper element, so the two produce different XML.
                Me.targetWeightsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class modifyModelWeightsResponse
        
        ''' <summary>
        ''' Typed as instrumentAmountWeightedModel rather than modelType, so callers reach
        ''' targetWeights on the returned model without a cast.
        ''' </summary>
        Private modelField As instrumentAmountWeightedModel
        
        '''<remarks/>
        Public Property model() As instrumentAmountWeightedModel
            Get
                Return Me.modelField
            End Get
            Set
                Me.modelField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class getMemberRequest
        
        ''' <summary>
        ''' The only input of this lookup request, sent as a token-typed loginId element.
        ''' </summary>
        Private loginIdField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property loginId() As String
            Get
                Return Me.loginIdField
            End Get
            Set
                Me.loginIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class getMemberResponse
        
        ''' <summary>
        ''' Returned member, or Nothing when the reply has no member element.
        ''' </summary>
        Private memberField As member
        
        '''<remarks/>
        Public Property member() As member
            Get
                Return Me.memberField
            End Get
            Set
                Me.memberField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws-test")>  _
    Public Class externalTransferInHoldingsRequest
        
        ''' <summary>
        ''' Destination folio for the transferred holdings. It is written before the holdings list
        ''' because it is declared first.
        ''' </summary>
        Private toFolioNumberField As String
        
        ''' <summary>
        ''' Written as a holdings wrapper with one holding child per entry. A Nothing entry is
        ''' skipped because IsNullable is False, and a Nothing array omits the wrapper.
        ''' </summary>
        Private holdingsField() As transferHolding
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property toFolioNumber() As String
            Get
                Return Me.toFolioNumberField
            End Get
            Set
                Me.toFolioNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("holding", IsNullable:=false)>  _
        Public Property holdings() As transferHolding()
            Get
                Return Me.holdingsField
            End Get
            Set
                Me.holdingsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws-test")>  _
    Public Class externalTransferInHoldingsResponse
        
        ''' <summary>
        ''' Folio returned with the transfer reply; it is populated only by deserialization and
        ''' stays Nothing if absent.
        ''' </summary>
        Private folioField As folio
        
        '''<remarks/>
        Public Property folio() As folio
            Get
                Return Me.folioField
            End Get
            Set
                Me.folioField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class getAccountRequest
        
        ''' <summary>
        ''' Token-typed login id, the only value this account lookup request carries.
        ''' </summary>
        Private loginIdField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property loginId() As String
            Get
                Return Me.loginIdField
            End Get
            Set
                Me.loginIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class getAccountResponse
        
        ''' <summary>
        ''' XmlElement makes each account a direct sibling account element with no enclosing
        ''' wrapper, unlike the wrapped arrays elsewhere in this file, so several accounts appear
        ''' side by side in the reply. A new instance starts with this Nothing.
        ''' </summary>
        Private accountField() As account
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("account")>  _
        Public Property account() As account()
            Get
                ' Returns the deserialized array directly, so check it for Nothing before looping
                ' over it.
                Return Me.accountField
            End Get
            Set
                Me.accountField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class placeFolioOrderRequest
        
        ''' <summary>
        ''' Starts True from the constructor below, not from the Boolean default of False.
        ''' </summary>
        Private rejectOnWarningsField As Boolean
        
        Private enableAutoSellAllField As Boolean
        
        ''' <summary>
        ''' The order itself, written after the two flags because of declaration order; Nothing
        ''' omits the folioOrder element.
        ''' </summary>
        Private folioOrderField As folioOrderRequest
        
        '''<remarks/>
        Public Sub New()
            ' Runs before any property is touched, including when XmlSerializer creates the object
            ' while reading XML.
            MyBase.New
            ' The serializer calls this constructor first, so a deserialized request that lacks
            ' rejectOnWarnings keeps True instead of falling back to False.
            Me.rejectOnWarningsField = true
            ' This is a Boolean with no companion Specified flag, so its value is always written
            ' out. A caller who never sets it sends True.
            Me.enableAutoSellAllField = true
        End Sub
        
        '''<remarks/>
        Public Property rejectOnWarnings() As Boolean
            Get
                Return Me.rejectOnWarningsField
            End Get
            Set
                Me.rejectOnWarningsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property enableAutoSellAll() As Boolean
            Get
                Return Me.enableAutoSellAllField
            End Get
            Set
                Me.enableAutoSellAllField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property folioOrder() As folioOrderRequest
            Get
                Return Me.folioOrderField
            End Get
            Set
                Me.folioOrderField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class placeFolioOrderResponse
        
        ''' <summary>
        ''' Token-typed folio number carried in the order reply.
        ''' </summary>
        Private folioNumberField As String
        
        ''' <summary>
        ''' Serialized as a plain string element, without the token data type used on folioNumber.
        ''' </summary>
        Private orderNumberField As String
        
        ''' <summary>
        ''' Filled by the serializer from the orderState element of the reply, using the
        ''' serialization rules of the orderState type.
        ''' </summary>
        Private orderStateField As orderState
        
        ''' <summary>
        ''' Messages arrive in a messages wrapper with one message child each. See messagesMessage
        ''' for how each child maps to severity and text.
        ''' </summary>
        Private messagesField() As messagesMessage
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property folioNumber() As String
            Get
                Return Me.folioNumberField
            End Get
            Set
                Me.folioNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property orderNumber() As String
            Get
                Return Me.orderNumberField
            End Get
            Set
                Me.orderNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property orderState() As orderState
            Get
                Return Me.orderStateField
            End Get
            Set
                Me.orderStateField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("message", IsNullable:=false)>  _
        Public Property messages() As messagesMessage()
            Get
                Return Me.messagesField
            End Get
            Set
                Me.messagesField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class messagesMessage
        
        ''' <summary>
        ''' Mapped to the severity XML attribute rather than a child element, so a message element
        ''' carries its level as an attribute whose value is one of the messageSeverity names.
        ''' </summary>
        Private severityField As messageSeverity
        
        ''' <summary>
        ''' Holds the character content of the message element.
        ''' </summary>
        Private valueField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property severity() As messageSeverity
            Get
                ' An attribute value that is not one of the messageSeverity names makes
                ' deserialization of the whole reply fail.
                Return Me.severityField
            End Get
            Set
                Me.severityField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                ' XmlText maps this property to the text between the message tags. XmlSerializer
                ' permits only one such text member per class.
                Return Me.valueField
            End Get
            Set
                ' Inside this Set block, the bare name value means the incoming argument, not the
                ' Value property, even though Visual Basic ignores case; Me.valueField keeps the
                ' target unambiguous.
                Me.valueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class newFolioRequest
        
        ''' <summary>
        ''' Token-typed account under which the new folio is created.
        ''' </summary>
        Private accountNumberField As String
        
        ''' <summary>
        ''' Plain string without the token data type, so its declared schema type differs from
        ''' accountNumber.
        ''' </summary>
        Private folioNameField As String
        
        ''' <summary>
        ''' Set to False by the constructor below and always serialized, since it is a Boolean with
        ''' no Specified flag.
        ''' </summary>
        Private autoReinvestDividendsField As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' False is also the Boolean default, so this line only makes the starting value
            ' explicit. A new or deserialized request sends False unless the caller changes it.
            Me.autoReinvestDividendsField = false
        End Sub
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property accountNumber() As String
            Get
                Return Me.accountNumberField
            End Get
            Set
                Me.accountNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property folioName() As String
            Get
                Return Me.folioNameField
            End Get
            Set
                Me.folioNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property autoReinvestDividends() As Boolean
            Get
                Return Me.autoReinvestDividendsField
            End Get
            Set
                Me.autoReinvestDividendsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class newFolioResponse
        
        Private folioField As folio
        
        '''<remarks/>
        Public Property folio() As folio
            Get
                Return Me.folioField
            End Get
            Set
                Me.folioField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws-test")>  _
    Public Class depositCashRequest
        
        ''' <summary>
        ''' Token-typed account that receives the cash.
        ''' </summary>
        Private toAccountNumberField As String
        
        ''' <summary>
        ''' Decimal stores an amount such as 10.10 exactly, with no binary rounding. As a value type
        ''' it is always written, so a request built without setting it sends 0.
        ''' </summary>
        Private amountField As Decimal
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property toAccountNumber() As String
            Get
                Return Me.toAccountNumberField
            End Get
            Set
                Me.toAccountNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property amount() As Decimal
            Get
                Return Me.amountField
            End Get
            Set
                ' There is no range check here, so a zero or negative amount is passed through
                ' unchanged into the XML.
                Me.amountField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws-test")>  _
    Public Class depositCashResponse
        
        ''' <summary>
        ''' Account returned in the deposit reply, or Nothing when the reply has no account element.
        ''' </summary>
        Private accountField As account
        
        '''<remarks/>
        Public Property account() As account
            Get
                Return Me.accountField
            End Get
            Set
                Me.accountField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class getFolioOrderStatusRequest
        
        ''' <summary>
        ''' Folio whose orders are queried, sent as a token-typed element.
        ''' </summary>
        Private folioNumberField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property folioNumber() As String
            Get
                Return Me.folioNumberField
            End Get
            Set
                Me.folioNumberField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class getFolioOrderStatusResponse
        
        ''' <summary>
        ''' Read from a folioOrders wrapper holding one folioOrder item per order. The array has one
        ''' entry for each item read.
        ''' </summary>
        Private folioOrdersField() As folioOrderStatus
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("folioOrder", IsNullable:=false)>  _
        Public Property folioOrders() As folioOrderStatus()
            Get
                Return Me.folioOrdersField
            End Get
            Set
                Me.folioOrdersField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws-test")>  _
    Public Class newAccountRequest
        
        ''' <summary>
        ''' Owner login for the new account, token-typed like the other login ids in this file.
        ''' </summary>
        Private loginIdField As String
        
        ''' <summary>
        ''' Token-typed name given to the new account.
        ''' </summary>
        Private accountNameField As String
        
        ''' <summary>
        ''' Written as an accountType element using the serialization rules of accountTypeFacet.
        ''' </summary>
        Private accountTypeField As accountTypeFacet
        
        ''' <summary>
        ''' Written under its own taxLotClosingStrategy element after accountType, following
        ''' declaration order.
        ''' </summary>
        Private taxLotClosingStrategyField As taxLotClosingStrategy
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property loginId() As String
            Get
                Return Me.loginIdField
            End Get
            Set
                Me.loginIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property accountName() As String
            Get
                Return Me.accountNameField
            End Get
            Set
                Me.accountNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property accountType() As accountTypeFacet
            Get
                Return Me.accountTypeField
            End Get
            Set
                Me.accountTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property taxLotClosingStrategy() As taxLotClosingStrategy
            Get
                Return Me.taxLotClosingStrategyField
            End Get
            Set
                Me.taxLotClosingStrategyField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws-test")>  _
    Public Class newAccountResponse
        
        ''' <summary>
        ''' New account as returned in the reply; it stays Nothing if the element is missing.
        ''' </summary>
        Private accountField As account
        
        '''<remarks/>
        Public Property account() As account
            Get
                Return Me.accountField
            End Get
            Set
                Me.accountField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class cancelFolioOrderRequest
        
        ''' <summary>
        ''' Sent as a plain string element, not token-typed like the folio numbers. It identifies
        ''' the order to cancel.
        ''' </summary>
        Private orderNumberField As String
        
        '''<remarks/>
        Public Property orderNumber() As String
            Get
                Return Me.orderNumberField
            End Get
            Set
                Me.orderNumberField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class cancelFolioOrderResponse
        
        ''' <summary>
        ''' Declared before folioOrderStatus, so the messages wrapper comes first in the XML. Its
        ''' entries use the same messagesMessage mapping as the order placement reply.
        ''' </summary>
        Private messagesField() As messagesMessage
        
        ''' <summary>
        ''' Status of the order as reported in the cancel reply, populated only by deserialization.
        ''' </summary>
        Private folioOrderStatusField As folioOrderStatus
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("message", IsNullable:=false)>  _
        Public Property messages() As messagesMessage()
            Get
                Return Me.messagesField
            End Get
            Set
                Me.messagesField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property folioOrderStatus() As folioOrderStatus
            Get
                Return Me.folioOrderStatusField
            End Get
            Set
                Me.folioOrderStatusField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class getModelCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw reply values supplied to the Friend constructor. Result reads only slot 0, so any
        ''' other slots are never looked at.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Declared Friend, so only code in this assembly builds these arguments, passing the reply
        ''' objects together with the outcome of the call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the exception, the cancelled flag and the user state, which
            ' RaiseExceptionIfNecessary and UserState read later.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array reference as given; nothing is copied or checked here.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As modelType()
            Get
                ' Throws InvalidOperationException if the call was cancelled, or
                ' TargetInvocationException wrapping the stored exception if it failed. The cast
                ' below therefore runs only for a call that finished normally.
                Me.RaiseExceptionIfNecessary
                ' Casts slot 0 to a modelType array. Elements may be derived models such as
                ' instrumentAmountWeightedModel, and a Nothing slot yields Nothing rather than an
                ' error.
                Return CType(Me.results(0),modelType())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class newMemberCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as in getModelCompletedEventArgs; results(0) is expected to hold a
        ''' newMemberResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As newMemberResponse
            Get
                ' Reading Result on a failed or cancelled call throws here. Handlers that want no
                ' exception should check Error and Cancelled first.
                Me.RaiseExceptionIfNecessary
                ' If the slot holds some other type, CType throws InvalidCastException. A results
                ' array that is Nothing or empty fails at the index before any cast happens.
                Return CType(Me.results(0),newMemberResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class modifyModelWeightsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Arguments after results must be passed in the same order as the base constructor takes
        ''' them: exception, cancel flag, then user state.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As modifyModelWeightsResponse
            Get
                ' The outcome is checked on every read of Result, not just once, so repeated reads
                ' on a failed call keep throwing.
                Me.RaiseExceptionIfNecessary
                ' Returns the response held in slot 0, whose model property carries the weights as
                ' reported by the reply.
                Return CType(Me.results(0),modifyModelWeightsResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class getMemberCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The user state given here comes back unchanged through the base UserState property,
        ''' which lets a handler match this completion to the call that started it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As getMemberResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the same getMemberResponse instance that was stored, not a copy.
                Return CType(Me.results(0),getMemberResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class externalTransferInHoldingsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Keeps a reference to the caller's array, so later changes to that array show through
        ''' Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As externalTransferInHoldingsResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' For example, if results holds one externalTransferInHoldingsResponse, Result
                ' returns that object; if results is empty, reading Result throws
                ' IndexOutOfRangeException.
                Return CType(Me.results(0),externalTransferInHoldingsResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class getAccountCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The exception passed here becomes the Error property and is what
        ''' RaiseExceptionIfNecessary wraps when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As getAccountResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The returned response may still hold a Nothing account array, so the success of
                ' this cast says nothing about how many accounts came back.
                Return CType(Me.results(0),getAccountResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class placeFolioOrderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' When cancelled is True, Result always throws, whatever the results array contains.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As placeFolioOrderResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Yields the placeFolioOrderResponse stored in slot 0, carrying the folio number,
                ' order number, order state and messages.
                Return CType(Me.results(0),placeFolioOrderResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class newFolioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Builds the completion arguments for a new folio call from the reply array and the call's
        ''' outcome.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As newFolioResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing in slot 0 passes through the cast as Nothing, so handlers should check
                ' it before reading folio.
                Return CType(Me.results(0),newFolioResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class depositCashCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Stores the deposit reply array for the Result property to unpack later.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As depositCashResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the deposit reply; its account property is the part handlers usually
                ' read.
                Return CType(Me.results(0),depositCashResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class getFolioOrderStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Keeps the order status reply array until a handler reads Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As getFolioOrderStatusResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the status reply, whose folioOrders array may be Nothing if the reply
                ' had no wrapper.
                Return CType(Me.results(0),getFolioOrderStatusResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class newAccountCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Holds the reply array for a new account call; only index 0 is used.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As newAccountResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the newAccountResponse from slot 0 once the outcome check has passed.
                Return CType(Me.results(0),newAccountResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class cancelFolioOrderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Holds the cancel reply array along with the outcome stored by the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As cancelFolioOrderResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the cancel reply, which carries both the messages and the resulting
                ' order status.
                Return CType(Me.results(0),cancelFolioOrderResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class getFolioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Unlike most completed-argument classes here, slot 0 holds a bare folio array rather than
        ''' a response wrapper object.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As folio()
            Get
                Me.RaiseExceptionIfNecessary
                ' Casts slot 0 to a folio array, in the same way getModelCompletedEventArgs
                ' returns a bare array.
                Return CType(Me.results(0),folio())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub getModelCompletedEventHandler(ByVal sender As Object, ByVal e As getModelCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub modifyModelWeightsCompletedEventHandler(ByVal sender As Object, ByVal e As modifyModelWeightsCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub getMemberCompletedEventHandler(ByVal sender As Object, ByVal e As getMemberCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub externalTransferInHoldingsCompletedEventHandler(ByVal sender As Object, ByVal e As externalTransferInHoldingsCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub getAccountCompletedEventHandler(ByVal sender As Object, ByVal e As getAccountCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub depositCashCompletedEventHandler(ByVal sender As Object, ByVal e As depositCashCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub getFolioOrderStatusCompletedEventHandler(ByVal sender As Object, ByVal e As getFolioOrderStatusCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub cancelFolioOrderCompletedEventHandler(ByVal sender As Object, ByVal e As cancelFolioOrderCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub getFolioCompletedEventHandler(ByVal sender As Object, ByVal e As getFolioCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Enum folioOrderExecutionType
        
        '''<remarks/>
        WINDOW = 0
        
        '''<remarks/>
        DIRECT = 1
        
        '''<remarks/>
        PAPER = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Enum messageSeverity
        
        '''<remarks/>
        [ERROR] = 0
        
        '''<remarks/>
        WARNING = 1
        
        '''<remarks/>
        INFO = 2
    End Enum
End Namespace
