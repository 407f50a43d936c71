' Holds plain data classes that XmlSerializer turns into XML and reads back from it, covering
' members, addresses, accounts, folios, holdings and folio and instrument orders. Each class keeps
' its values in private fields behind public properties, and every setter stores what it gets
' without checks, so nothing here validates or computes anything. Attributes on each property
' decide whether it becomes an XML attribute, a child element, element text or a list. Abstract or
' base classes name their subclasses with XmlInclude, so a member typed as the base can hold any
' listed subclass, which is written with an xsi:type marker; several of those subclasses are empty
' and carry meaning only through their type. Optional numbers are paired with a Boolean Specified
' property, which the serializer checks before writing the value and sets to True when it reads
' one.
Option Strict Off
Option Explicit On


Namespace WSFOLIOfn
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(instrumentAmountWeightedModel))>  _
    Public MustInherit Class modelType
        
        ''' <summary>
        ''' Backing field for the modelNumber attribute, declared with the XML Schema token type;
        ''' when it is Nothing the serializer leaves the attribute out. The class is abstract, so
        ''' only a subclass such as instrumentAmountWeightedModel, which XmlInclude names, can be
        ''' written where a modelType is expected.
        ''' </summary>
        Private modelNumberField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="token")>  _
        Public Property modelNumber() As String
            Get
                Return Me.modelNumberField
            End Get
            Set
                Me.modelNumberField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws-test"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(jointRightsOfSurvivorship)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(individual))>  _
    Public MustInherit Class accountTypeFacet
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws-test")>  _
    Public Class jointRightsOfSurvivorship
        Inherits accountTypeFacet
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws-test")>  _
    Public Class individual
        Inherits accountTypeFacet
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class orderState
        
        ''' <summary>
        ''' Becomes the reason attribute of an orderState element; it stays Nothing, and so is left
        ''' out, unless the sender includes it.
        ''' </summary>
        Private reasonField As String
        
        ''' <summary>
        ''' Because its property carries XmlText, this value is written as the text content of the
        ''' orderState element rather than as a child, so the element reads as a bare state value
        ''' with an optional reason attribute beside it.
        ''' </summary>
        Private valueField As orderStateType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="token")>  _
        Public Property reason() As String
            Get
                Return Me.reasonField
            End Get
            Set
                Me.reasonField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As orderStateType
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(stopLimitOrderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(stopOrderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(marketOrderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(limitOrderType))>  _
    Public MustInherit Class orderType
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class stopLimitOrderType
        Inherits orderType
        
        ''' <summary>
        ''' Both prices of a stop-limit order are plain Decimal attributes with no Specified flag,
        ''' so the serializer always writes them, as 0 if never set; a reader can't tell an unset
        ''' price from a real zero.
        ''' </summary>
        Private limitPriceField As Decimal
        
        ''' <summary>
        ''' Stored independently of limitPrice; nothing here requires the stop price to sit above or
        ''' below the limit price, so any pair the caller sets is sent as given.
        ''' </summary>
        Private stopPriceField As Decimal
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property limitPrice() As Decimal
            Get
                Return Me.limitPriceField
            End Get
            Set
                Me.limitPriceField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property stopPrice() As Decimal
            Get
                Return Me.stopPriceField
            End Get
            Set
                Me.stopPriceField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class stopOrderType
        Inherits orderType
        
        ''' <summary>
        ''' Same always-written stop price as the stop-limit order, but this subclass has no limit
        ''' price, so its XML element carries only this one attribute.
        ''' </summary>
        Private stopPriceField As Decimal
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property stopPrice() As Decimal
            Get
                Return Me.stopPriceField
            End Get
            Set
                Me.stopPriceField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class limitOrderType
        Inherits orderType
        
        ''' <summary>
        ''' Only attribute of a limit order; written on every serialization, so leaving it unset
        ''' sends a limit price of 0.
        ''' </summary>
        Private limitPriceField As Decimal
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property limitPrice() As Decimal
            Get
                Return Me.limitPriceField
            End Get
            Set
                Me.limitPriceField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class marketOrderType
        Inherits orderType
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(instrumentOrderStatus)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(instrumentOrderRequest))>  _
    Public MustInherit Class instrumentOrder
        
        ''' <summary>
        ''' Shared by both instrumentOrderStatus and instrumentOrderRequest through inheritance;
        ''' written as a token attribute and omitted while Nothing.
        ''' </summary>
        Private symbolField As String
        
        ''' <summary>
        ''' No Specified flag pairs with this attribute, so it is always written; if the caller
        ''' never assigns it, the default value of orderIntention goes out.
        ''' </summary>
        Private intentionField As orderIntention
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="token")>  _
        Public Property symbol() As String
            Get
                Return Me.symbolField
            End Get
            Set
                Me.symbolField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property intention() As orderIntention
            Get
                Return Me.intentionField
            End Get
            Set
                Me.intentionField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class instrumentOrderStatus
        Inherits instrumentOrder
        
        ''' <summary>
        ''' Typed as the abstract orderType, so the object placed here must be one of the subclasses
        ''' that orderType lists with XmlInclude; the serializer writes it as an orderType element
        ''' whose xsi:type names the concrete class, and an unlisted subclass makes serialization
        ''' throw InvalidOperationException.
        ''' </summary>
        Private orderTypeField As orderType
        
        ''' <summary>
        ''' amount and quantity are both written as elements on every serialization, each defaulting
        ''' to 0, so a status always carries both even when only one was meaningful to the sender.
        ''' </summary>
        Private amountField As Decimal
        
        Private quantityField As Decimal
        
        ''' <summary>
        ''' Written as the term element only when termFieldSpecified is True; otherwise the element
        ''' is left out no matter what this field holds.
        ''' </summary>
        Private termField As orderTermType
        
        ''' <summary>
        ''' Read by the serializer through termSpecified to decide whether term is written, and set
        ''' to True by it when a term element is read, so after reading it tells whether the input
        ''' had one.
        ''' </summary>
        Private termFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nested orderState for this single instrument order, carrying its state text and optional
        ''' reason; left out of the XML while Nothing.
        ''' </summary>
        Private instrumentOrderStateField As orderState
        
        ''' <summary>
        ''' Written as a fills element wrapping one fill element per entry; because IsNullable is
        ''' False, Nothing entries are skipped rather than written as nil, and a Nothing array
        ''' leaves out the fills element entirely.
        ''' </summary>
        Private fillsField() As instrumentOrderStatusFill
        
        ''' <summary>
        ''' Plain string attribute, not a token, so its text is declared with the ordinary XML
        ''' Schema string type; omitted while Nothing.
        ''' </summary>
        Private companyNameField As String
        
        '''<remarks/>
        Public Property orderType() As orderType
            Get
                Return Me.orderTypeField
            End Get
            Set
                Me.orderTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property amount() As Decimal
            Get
                Return Me.amountField
            End Get
            Set
                Me.amountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property quantity() As Decimal
            Get
                Return Me.quantityField
            End Get
            Set
                Me.quantityField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property term() As orderTermType
            Get
                Return Me.termField
            End Get
            Set
                ' Assigning term does not touch termSpecified; for example, setting term and
                ' leaving termSpecified False serializes a status with no term element, so callers
                ' must set both.
                Me.termField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property termSpecified() As Boolean
            Get
                Return Me.termFieldSpecified
            End Get
            Set
                Me.termFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property instrumentOrderState() As orderState
            Get
                Return Me.instrumentOrderStateField
            End Get
            Set
                Me.instrumentOrderStateField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("fill", IsNullable:=false)>  _
        Public Property fills() As instrumentOrderStatusFill()
            Get
                ' Returns the stored array itself, not a copy, so changing an entry through this
                ' getter changes the fills this status will serialize.
                Return Me.fillsField
            End Get
            Set
                Me.fillsField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property companyName() As String
            Get
                Return Me.companyNameField
            End Get
            Set
                Me.companyNameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class instrumentOrderStatusFill
        
        ''' <summary>
        ''' The fill class is marked as an anonymous type, so it has no named schema type of its own
        ''' and appears only as the fill items inside fills; all three of its values are always
        ''' written as elements.
        ''' </summary>
        Private fillQuantityField As Decimal
        
        ''' <summary>
        ''' Stored independently of fillQuantity and fillPrice; for a fill of 10 at a price of 2.5
        ''' nothing here makes the amount 25, it holds whatever value was set or read.
        ''' </summary>
        Private fillAmountField As Decimal
        
        ''' <summary>
        ''' Always written, as 0 when unset, since no Specified flag controls it.
        ''' </summary>
        Private fillPriceField As Decimal
        
        '''<remarks/>
        Public Property fillQuantity() As Decimal
            Get
                Return Me.fillQuantityField
            End Get
            Set
                Me.fillQuantityField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property fillAmount() As Decimal
            Get
                Return Me.fillAmountField
            End Get
            Set
                Me.fillAmountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property fillPrice() As Decimal
            Get
                Return Me.fillPriceField
            End Get
            Set
                Me.fillPriceField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class instrumentOrderRequest
        Inherits instrumentOrder
        
        ''' <summary>
        ''' Same abstract orderType rule as on the status class: the assigned object must be a
        ''' subclass that orderType lists with XmlInclude, and it is written with an xsi:type marker
        ''' naming that subclass.
        ''' </summary>
        Private orderTypeField As orderType
        
        ''' <summary>
        ''' amount and quantity are both always written as elements; nothing here makes a request
        ''' choose one of them, so an unused one goes out as 0.
        ''' </summary>
        Private amountField As Decimal
        
        Private quantityField As Decimal
        
        '''<remarks/>
        Public Property orderType() As orderType
            Get
                Return Me.orderTypeField
            End Get
            Set
                Me.orderTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property amount() As Decimal
            Get
                Return Me.amountField
            End Get
            Set
                Me.amountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property quantity() As Decimal
            Get
                Return Me.quantityField
            End Get
            Set
                Me.quantityField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(folioOrderRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(folioWindowOrderRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(folioOrderStatus))>  _
    Public MustInherit Class folioOrder
        
        ''' <summary>
        ''' Shared by folioOrderStatus and folioOrderRequest; written as a token attribute, whereas
        ''' the folio class writes its folioNumber as a child element.
        ''' </summary>
        Private folioNumberField As String
        
        ''' <summary>
        ''' Always written as an attribute, since no Specified flag accompanies it; an unset value
        ''' sends the default of folioOrderExecutionType.
        ''' </summary>
        Private executionTypeField As folioOrderExecutionType
        
        ''' <summary>
        ''' Written as the orderLimitPercent attribute only while orderLimitPercentFieldSpecified is
        ''' True; for example, setting it to 5 and leaving the flag False sends no limit at all.
        ''' </summary>
        Private orderLimitPercentField As Decimal
        
        ''' <summary>
        ''' The serializer reads this flag through orderLimitPercentSpecified before writing the
        ''' limit and sets it to True when it reads one; the orderLimitPercent setter never changes
        ''' it.
        ''' </summary>
        Private orderLimitPercentFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="token")>  _
        Public Property folioNumber() As String
            Get
                Return Me.folioNumberField
            End Get
            Set
                Me.folioNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property executionType() As folioOrderExecutionType
            Get
                Return Me.executionTypeField
            End Get
            Set
                Me.executionTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property orderLimitPercent() As Decimal
            Get
                Return Me.orderLimitPercentField
            End Get
            Set
                Me.orderLimitPercentField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property orderLimitPercentSpecified() As Boolean
            Get
                Return Me.orderLimitPercentFieldSpecified
            End Get
            Set
                Me.orderLimitPercentFieldSpecified = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class folioOrderStatus
        Inherits folioOrder
        
        ''' <summary>
        ''' Written as an orderNumber child element rather than an attribute, unlike folioNumber on
        ''' the base class; omitted while Nothing.
        ''' </summary>
        Private orderNumberField As String
        
        ''' <summary>
        ''' Folio-level state for the whole order, separate from the orderState each
        ''' instrumentOrderStatus holds for itself; nothing here keeps the two consistent.
        ''' </summary>
        Private orderStateField As orderState
        
        ''' <summary>
        ''' Each entry is written as an instrumentOrder element inside an instrumentOrders wrapper,
        ''' the same element names folioOrderRequest uses, though here each entry holds the fuller
        ''' status type; Nothing entries are skipped.
        ''' </summary>
        Private instrumentOrdersField() As instrumentOrderStatus
        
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
        <System.Xml.Serialization.XmlArrayItemAttribute("instrumentOrder", IsNullable:=false)>  _
        Public Property instrumentOrders() As instrumentOrderStatus()
            Get
                Return Me.instrumentOrdersField
            End Get
            Set
                Me.instrumentOrdersField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(folioOrderRequest))>  _
    Public MustInherit Class folioWindowOrderRequest
        Inherits folioOrder
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class folioOrderRequest
        Inherits folioWindowOrderRequest
        
        ''' <summary>
        ''' Entries are written as instrumentOrder elements inside an instrumentOrders wrapper,
        ''' matching the names folioOrderStatus uses, so the two classes differ in item type but not
        ''' in element names. The abstract folioWindowOrderRequest between this class and folioOrder
        ''' adds no fields and names only this class through XmlInclude.
        ''' </summary>
        Private instrumentOrdersField() As instrumentOrderRequest
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("instrumentOrder", IsNullable:=false)>  _
        Public Property instrumentOrders() As instrumentOrderRequest()
            Get
                Return Me.instrumentOrdersField
            End Get
            Set
                ' Stores the caller's array reference, so later changes to that array show up in
                ' the next serialization of this request.
                Me.instrumentOrdersField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class account
        
        ''' <summary>
        ''' Written as the cash element only when cashFieldSpecified is True; the setter does not
        ''' set the flag, so a cash value of 1000 with the flag False is left out of the XML.
        ''' </summary>
        Private cashField As Decimal
        
        ''' <summary>
        ''' Set to True by the serializer when a cash element is read, so after reading it tells
        ''' whether the input included a cash balance.
        ''' </summary>
        Private cashFieldSpecified As Boolean
        
        ''' <summary>
        ''' Holds the folios child element; the wrapper class inside lists folio numbers as strings,
        ''' not folio objects.
        ''' </summary>
        Private foliosField As accountFolios
        
        ''' <summary>
        ''' Token attribute; account numbers in memberAccounts and folio refer to accounts only by
        ''' this string, and nothing here links the objects.
        ''' </summary>
        Private accountNumberField As String
        
        Private accountNameField As String
        
        '''<remarks/>
        Public Property cash() As Decimal
            Get
                Return Me.cashField
            End Get
            Set
                Me.cashField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property cashSpecified() As Boolean
            Get
                Return Me.cashFieldSpecified
            End Get
            Set
                Me.cashFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property folios() As accountFolios
            Get
                Return Me.foliosField
            End Get
            Set
                Me.foliosField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="token")>  _
        Public Property accountNumber() As String
            Get
                Return Me.accountNumberField
            End Get
            Set
                Me.accountNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property accountName() As String
            Get
                Return Me.accountNameField
            End Get
            Set
                Me.accountNameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class accountFolios
        
        ''' <summary>
        ''' Uses XmlElement rather than XmlArray, so each number becomes a repeated folioNumber
        ''' element directly inside folios with no further wrapper; a Nothing array writes an empty
        ''' folios element and reading leaves the array Nothing when no numbers appear.
        ''' </summary>
        Private folioNumberField() As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("folioNumber", DataType:="token")>  _
        Public Property folioNumber() As String()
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class folio
        
        Private folioNameField As String
        
        ''' <summary>
        ''' folioNumber and accountNumber are child elements here, while account and folioOrder
        ''' write the same values as attributes, so code that maps between these classes must handle
        ''' both forms.
        ''' </summary>
        Private folioNumberField As String
        
        Private accountNumberField As String
        
        ''' <summary>
        ''' Items are written as holding elements inside a holdings wrapper, with Nothing entries
        ''' skipped; an entry may be a transferHolding, which holding lists with XmlInclude and
        ''' which is then written with an xsi:type marker.
        ''' </summary>
        Private holdingsField() As holding
        
        ''' <summary>
        ''' Starts False and carries DefaultValue(False), so the serializer writes the attribute
        ''' only when it is True; when reading, a missing attribute leaves this initial False in
        ''' place.
        ''' </summary>
        Private autoReinvestDividendsField As Boolean = false
        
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
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
        Public Property holdings() As holding()
            Get
                Return Me.holdingsField
            End Get
            Set
                Me.holdingsField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.ComponentModel.DefaultValueAttribute(false),  _
         System.Xml.Serialization.XmlAttributeAttribute()>  _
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(transferHolding))>  _
    Public Class holding
        
        Private symbolField As String
        
        Private companyNameField As String
        
        ''' <summary>
        ''' quantity and costBasis have no Specified flag, so both attributes are always written, as
        ''' 0 when unset.
        ''' </summary>
        Private quantityField As Decimal
        
        Private costBasisField As Decimal
        
        ''' <summary>
        ''' Written as the price attribute only when priceFieldSpecified is True; the price setter
        ''' leaves that flag unchanged.
        ''' </summary>
        Private priceField As Decimal
        
        Private priceFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as the weight attribute only when weightFieldSpecified is True; setting weight
        ''' alone does not send it.
        ''' </summary>
        Private weightField As Decimal
        
        ''' <summary>
        ''' Set to True by the serializer when a weight attribute is read, so after reading it
        ''' separates a missing weight from a real 0.
        ''' </summary>
        Private weightFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="token")>  _
        Public Property symbol() As String
            Get
                Return Me.symbolField
            End Get
            Set
                Me.symbolField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="token")>  _
        Public Property companyName() As String
            Get
                Return Me.companyNameField
            End Get
            Set
                Me.companyNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property quantity() As Decimal
            Get
                Return Me.quantityField
            End Get
            Set
                Me.quantityField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property costBasis() As Decimal
            Get
                Return Me.costBasisField
            End Get
            Set
                Me.costBasisField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property price() As Decimal
            Get
                Return Me.priceField
            End Get
            Set
                Me.priceField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property priceSpecified() As Boolean
            Get
                Return Me.priceFieldSpecified
            End Get
            Set
                Me.priceFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property weight() As Decimal
            Get
                Return Me.weightField
            End Get
            Set
                Me.weightField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property weightSpecified() As Boolean
            Get
                Return Me.weightFieldSpecified
            End Get
            Set
                Me.weightFieldSpecified = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws-test")>  _
    Public Class transferHolding
        Inherits holding
        
        ''' <summary>
        ''' Only the date part is written, because of the date data type, and any time of day is
        ''' dropped; with no Specified flag the attribute is always sent, as 0001-01-01 when never
        ''' set. This subclass uses a different XML namespace from holding.
        ''' </summary>
        Private positionOpenDateField As Date
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>  _
        Public Property positionOpenDate() As Date
            Get
                Return Me.positionOpenDateField
            End Get
            Set
                Me.positionOpenDateField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class member
        
        ''' <summary>
        ''' A member is composed of separate identity, address, contact and account objects; each is
        ''' left out of the XML while Nothing, and the serializer does not require any of them when
        ''' reading.
        ''' </summary>
        Private identityField As personIdentity
        
        Private homeAddressField As address
        
        Private contactInfoField As contactInfo
        
        ''' <summary>
        ''' Lists account numbers only, as strings, not account objects.
        ''' </summary>
        Private accountsField As memberAccounts
        
        ''' <summary>
        ''' Token attribute on the member element; omitted while Nothing.
        ''' </summary>
        Private loginIdField As String
        
        '''<remarks/>
        Public Property identity() As personIdentity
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
        
        '''<remarks/>
        Public Property accounts() As memberAccounts
            Get
                Return Me.accountsField
            End Get
            Set
                Me.accountsField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="token")>  _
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(newPersonIdentity))>  _
    Public Class personIdentity
        
        ''' <summary>
        ''' title and suffix are token attributes while the name parts are plain string attributes;
        ''' all of them are left out while Nothing. The empty newPersonIdentity subclass, named here
        ''' with XmlInclude, is written with an xsi:type marker and adds no fields.
        ''' </summary>
        Private titleField As String
        
        Private firstNameField As String
        
        Private middleNameField As String
        
        Private lastNameField As String
        
        Private suffixField As String
        
        ''' <summary>
        ''' Written with the date data type, so the time of day is dropped; with no Specified flag
        ''' it is always sent, as 0001-01-01 if never set.
        ''' </summary>
        Private dateOfBirthField As Date
        
        ''' <summary>
        ''' Plain string attribute that is stored and written exactly as given, with no formatting
        ''' or checks.
        ''' </summary>
        Private taxIdField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="token")>  _
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property firstName() As String
            Get
                Return Me.firstNameField
            End Get
            Set
                Me.firstNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property middleName() As String
            Get
                Return Me.middleNameField
            End Get
            Set
                Me.middleNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property lastName() As String
            Get
                Return Me.lastNameField
            End Get
            Set
                Me.lastNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="token")>  _
        Public Property suffix() As String
            Get
                Return Me.suffixField
            End Get
            Set
                Me.suffixField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>  _
        Public Property dateOfBirth() As Date
            Get
                Return Me.dateOfBirthField
            End Get
            Set
                Me.dateOfBirthField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property taxId() As String
            Get
                Return Me.taxIdField
            End Get
            Set
                Me.taxIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws-test")>  _
    Public Class newPersonIdentity
        Inherits personIdentity
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class address
        
        Private address1Field As String
        
        Private address2Field As String
        
        Private address3Field As String
        
        Private cityField As String
        
        ''' <summary>
        ''' state is the only token attribute of an address; the other parts are plain strings
        ''' written as given and left out while Nothing.
        ''' </summary>
        Private stateField As String
        
        Private zipCodeField As String
        
        ''' <summary>
        ''' New addresses start with "US", and since the property has no DefaultValue the attribute
        ''' is written even when it still holds that initial value; when reading, a missing
        ''' countryCode leaves "US" in place.
        ''' </summary>
        Private countryCodeField As String = "US"
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property address1() As String
            Get
                Return Me.address1Field
            End Get
            Set
                Me.address1Field = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property address2() As String
            Get
                Return Me.address2Field
            End Get
            Set
                Me.address2Field = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property address3() As String
            Get
                Return Me.address3Field
            End Get
            Set
                Me.address3Field = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property city() As String
            Get
                Return Me.cityField
            End Get
            Set
                Me.cityField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="token")>  _
        Public Property state() As String
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property zipCode() As String
            Get
                Return Me.zipCodeField
            End Get
            Set
                Me.zipCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property countryCode() As String
            Get
                Return Me.countryCodeField
            End Get
            Set
                Me.countryCodeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class contactInfo
        
        ''' <summary>
        ''' deliveryMethod is a concrete class but lists emailDelivery and postalDelivery with
        ''' XmlInclude, so this element carries an xsi:type naming the subclass when one is stored,
        ''' and a plain deliveryMethod instance is written with no data.
        ''' </summary>
        Private deliveryMethodField As deliveryMethod
        
        ''' <summary>
        ''' The two phone numbers and email are plain attributes on contactInfo, left out while
        ''' Nothing.
        ''' </summary>
        Private homeTelephoneField As String
        
        Private workTelephoneField As String
        
        ''' <summary>
        ''' Separate from the email on emailDelivery, which is a child element of the delivery
        ''' method; nothing here keeps the two addresses in step.
        ''' </summary>
        Private emailField As String
        
        '''<remarks/>
        Public Property deliveryMethod() As deliveryMethod
            Get
                Return Me.deliveryMethodField
            End Get
            Set
                Me.deliveryMethodField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property homeTelephone() As String
            Get
                Return Me.homeTelephoneField
            End Get
            Set
                Me.homeTelephoneField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property workTelephone() As String
            Get
                Return Me.workTelephoneField
            End Get
            Set
                Me.workTelephoneField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(emailDelivery)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(postalDelivery))>  _
    Public Class deliveryMethod
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class postalDelivery
        Inherits deliveryMethod
        
        ''' <summary>
        ''' Postal delivery holds its own address object, separate from member.homeAddress; setting
        ''' one does not change the other.
        ''' </summary>
        Private addressField As address
        
        '''<remarks/>
        Public Property address() As address
            Get
                Return Me.addressField
            End Get
            Set
                Me.addressField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class emailDelivery
        Inherits deliveryMethod
        
        ''' <summary>
        ''' Written as a child element of the delivery method, whereas contactInfo writes its email
        ''' as an attribute.
        ''' </summary>
        Private emailField As String
        
        '''<remarks/>
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://foliofn.com/ws")>  _
    Public Class memberAccounts
        
        ''' <summary>
        ''' Uses XmlElement, so each account number is a repeated accountNumber element directly
        ''' inside accounts, the same layout accountFolios uses for folio numbers.
        ''' </summary>
        Private accountNumberField() As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("accountNumber", DataType:="token")>  _
        Public Property accountNumber() As String()
            Get
                Return Me.accountNumberField
            End Get
            Set
                Me.accountNumberField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://foliofn.com/ws")>  _
    Public Class instrumentTargetWeight
        
        ''' <summary>
        ''' Token attribute naming the instrument this target weight applies to; omitted while
        ''' Nothing.
        ''' </summary>
        Private symbolField As String
        
        ''' <summary>
        ''' Always written, as 0 if unset; each object holds one weight, so for entries of 60 and 30
        ''' nothing here checks that the weights reach any total.
        ''' </summary>
        Private weightField As Decimal
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="token")>  _
        Public Property symbol() As String
            Get
                Return Me.symbolField
            End Get
            Set
                Me.symbolField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property weight() As Decimal
            Get
                Return Me.weightField
            End Get
            Set
                Me.weightField = value
            End Set
        End Property
    End Class
    
End Namespace
