' Defines the SOAP message and data shapes a WCF client uses to talk to a trading web service: an
' order record, ETOrder, and request and response pairs for creating a strategy and listing
' strategies, each in a plain form and an EliteTrader-prefixed form. A caller fills a
' *RequestBody, wraps it in the matching *Request, and reads the outcome from the *ResponseBody
' inside the *Response. That outcome is a Boolean result plus sError and any list fields sent
' back. ETOrder stores values through change-checking setters that raise PropertyChanged, and
' keeps unrecognised XML elements in ExtensionData so they survive a read-then-write round trip.
' Option Strict Off allows implicit narrowing conversions and late binding in this file.
Option Strict Off
Option Explicit On


Namespace ETWebService
    
    ''' <summary>
    ''' Order record serialized under the contract name ETOrder in the service's namespace.
    ''' DataContract and Serializable are both applied, so it can go through the data-contract
    ''' serializer, which uses the DataMember properties, or a field-based formatter, which uses the
    ''' private fields. On the wire, members with no Order (OrderNumber, PositionID, StrategyID)
    ''' come first in alphabetical order, then Order 3 through 23 in ascending order. So BrokerName
    ''' is the fourth element and OrderEventName is the last. DebuggerStepThrough makes the debugger
    ''' step over all of its members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ETOrder", [Namespace]:="http://tradingservice.example/"),  _
     System.SerializableAttribute()>  _
    Public Class ETOrder
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds XML elements the data-contract serializer met but could not map to a member, and
        ''' writes them back on re-serialization. NonSerialized keeps it out of field-based
        ''' serialization, so those extra elements are lost on that path.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a field-based formatter read an older stream that lacks this field
        ''' and leave it Nothing instead of failing. The same pattern appears on each String field
        ''' here. The value-type fields carry no such attribute, in line with their IsRequired data
        ''' members.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderNumberField As String
        
        ''' <summary>
        ''' Nullable so an order can have no position at all. The data member is still required, so
        ''' the element must be present even when the value is Nothing.
        ''' </summary>
        Private PositionIDField As System.Nullable(Of Long)
        
        Private StrategyIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BrokerNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AccountNameField As String
        
        Private OrderIndexField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SymbolField As String
        
        ''' <summary>
        ''' SymbolType and the later Short codes (FundingStyle, OrderAction, OrderTIF, OrderType,
        ''' OrderEvent) each sit beside a separate *Name string. Nothing in this class maps a code
        ''' to its name, so setting one never updates the other.
        ''' </summary>
        Private SymbolTypeField As Short
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ExchangeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CountryField As String
        
        ''' <summary>
        ''' A Date that is never assigned stays at Date.MinValue. Because the member is required,
        ''' that value is still written out.
        ''' </summary>
        Private OrderDateField As Date
        
        Private ExecutionDateField As Date
        
        ''' <summary>
        ''' Single holds about seven significant digits, so prices and quantities lose precision
        ''' beyond that when stored here and sent over the wire.
        ''' </summary>
        Private ExecutionPriceField As Single
        
        Private QuantityField As Single
        
        Private FundingStyleField As Short
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FundingStyleNameField As String
        
        Private OrderActionField As Short
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderActionNameField As String
        
        Private OrderTIFField As Short
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderTIFNameField As String
        
        Private OrderTypeField As Short
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderTypeNameField As String
        
        Private OrderEventField As Short
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderEventNameField As String
        
        ''' <summary>
        ''' Implements IExtensibleDataObject so the serializer can attach unknown elements.
        ''' EditorBrowsable Advanced hides it from default IntelliSense lists, and unlike the data
        ''' properties, its setter raises no PropertyChanged.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' EmitDefaultValue:=false omits the element when the value is Nothing, and a missing
        ''' element reads back as Nothing. An empty string is not the default and is still written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property OrderNumber() As String
            Get
                Return Me.OrderNumberField
            End Get
            Set
                ' String setters compare references, not text. Assigning the same instance, or
                ' Nothing over Nothing, is skipped. Assigning a separately built string with equal
                ' text is stored and still raises PropertyChanged, the same for every String
                ' property below.
                If (Object.ReferenceEquals(Me.OrderNumberField, value) <> true) Then
                    Me.OrderNumberField = value
                    Me.RaisePropertyChanged("OrderNumber")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired:=true makes deserialization fail if the element is absent. With a Nullable
        ''' type, a present but nil element is accepted and yields Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property PositionID() As System.Nullable(Of Long)
            Get
                Return Me.PositionIDField
            End Get
            Set
                ' Nullable.Equals treats two Nothing values as equal, so clearing an already empty
                ' PositionID raises nothing. Going from Nothing to 5, or from 5 to 6, stores the
                ' value and raises the event.
                If (Me.PositionIDField.Equals(value) <> true) Then
                    Me.PositionIDField = value
                    Me.RaisePropertyChanged("PositionID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Has no Order, so it is written right after OrderNumber and PositionID by alphabetical
        ''' order. Being required, a value of 0 is still emitted, and a reply missing this element
        ''' fails to deserialize.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property StrategyID() As Integer
            Get
                Return Me.StrategyIDField
            End Get
            Set
                If (Me.StrategyIDField.Equals(value) <> true) Then
                    Me.StrategyIDField = value
                    Me.RaisePropertyChanged("StrategyID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order numbering in this class starts at 3. Orders 0 to 2 are not used, so only the
        ''' relative order against the unordered members and the later numbers matters.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property BrokerName() As String
            Get
                Return Me.BrokerNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BrokerNameField, value) <> true) Then
                    Me.BrokerNameField = value
                    Me.RaisePropertyChanged("BrokerName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public Property AccountName() As String
            Get
                Return Me.AccountNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.AccountNameField, value) <> true) Then
                    Me.AccountNameField = value
                    Me.RaisePropertyChanged("AccountName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required Integer, so 0 is written explicitly and an absent element is an error on read.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=5)>  _
        Public Property OrderIndex() As Integer
            Get
                Return Me.OrderIndexField
            End Get
            Set
                If (Me.OrderIndexField.Equals(value) <> true) Then
                    Me.OrderIndexField = value
                    Me.RaisePropertyChanged("OrderIndex")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public Property Symbol() As String
            Get
                Return Me.SymbolField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SymbolField, value) <> true) Then
                    Me.SymbolField = value
                    Me.RaisePropertyChanged("Symbol")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required Short code. The readable text travels separately in no paired name here, unlike
        ''' the order enums below.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=7)>  _
        Public Property SymbolType() As Short
            Get
                Return Me.SymbolTypeField
            End Get
            Set
                If (Me.SymbolTypeField.Equals(value) <> true) Then
                    Me.SymbolTypeField = value
                    Me.RaisePropertyChanged("SymbolType")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public Property Exchange() As String
            Get
                Return Me.ExchangeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ExchangeField, value) <> true) Then
                    Me.ExchangeField = value
                    Me.RaisePropertyChanged("Exchange")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=9)>  _
        Public Property Country() As String
            Get
                Return Me.CountryField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CountryField, value) <> true) Then
                    Me.CountryField = value
                    Me.RaisePropertyChanged("Country")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required, so every serialized order carries an OrderDate even if the caller never set
        ''' it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=10)>  _
        Public Property OrderDate() As Date
            Get
                Return Me.OrderDateField
            End Get
            Set
                ' Date.Equals compares ticks only and ignores Kind. Assigning a value with the
                ' same ticks but a different Kind, such as Utc over Local, is skipped, and the
                ' field keeps its old Kind. The same applies to ExecutionDate.
                If (Me.OrderDateField.Equals(value) <> true) Then
                    Me.OrderDateField = value
                    Me.RaisePropertyChanged("OrderDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=11)>  _
        Public Property ExecutionDate() As Date
            Get
                Return Me.ExecutionDateField
            End Get
            Set
                ' Same ticks-only comparison as OrderDate, so a Kind-only change is not stored.
                If (Me.ExecutionDateField.Equals(value) <> true) Then
                    Me.ExecutionDateField = value
                    Me.RaisePropertyChanged("ExecutionDate")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required Single. A float value is always written, including 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=12)>  _
        Public Property ExecutionPrice() As Single
            Get
                Return Me.ExecutionPriceField
            End Get
            Set
                ' Single.Equals treats NaN as equal to NaN, unlike the = operator. Assigning NaN
                ' twice raises PropertyChanged once. The same holds for Quantity.
                If (Me.ExecutionPriceField.Equals(value) <> true) Then
                    Me.ExecutionPriceField = value
                    Me.RaisePropertyChanged("ExecutionPrice")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Example of the Single limit: assigning 16777217 stores 16777216, since that integer has
        ''' no exact Single form.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=13)>  _
        Public Property Quantity() As Single
            Get
                Return Me.QuantityField
            End Get
            Set
                If (Me.QuantityField.Equals(value) <> true) Then
                    Me.QuantityField = value
                    Me.RaisePropertyChanged("Quantity")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required numeric code, sent alongside the optional FundingStyleName text that follows it
        ''' at Order 15.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=14)>  _
        Public Property FundingStyle() As Short
            Get
                Return Me.FundingStyleField
            End Get
            Set
                If (Me.FundingStyleField.Equals(value) <> true) Then
                    Me.FundingStyleField = value
                    Me.RaisePropertyChanged("FundingStyle")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Optional text paired with FundingStyle. Nothing is omitted from the XML, and no check
        ''' ties it to the code's value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=15)>  _
        Public Property FundingStyleName() As String
            Get
                Return Me.FundingStyleNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FundingStyleNameField, value) <> true) Then
                    Me.FundingStyleNameField = value
                    Me.RaisePropertyChanged("FundingStyleName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required numeric code for the action. Its text form follows at Order 17.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=16)>  _
        Public Property OrderAction() As Short
            Get
                Return Me.OrderActionField
            End Get
            Set
                If (Me.OrderActionField.Equals(value) <> true) Then
                    Me.OrderActionField = value
                    Me.RaisePropertyChanged("OrderAction")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=17)>  _
        Public Property OrderActionName() As String
            Get
                Return Me.OrderActionNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.OrderActionNameField, value) <> true) Then
                    Me.OrderActionNameField = value
                    Me.RaisePropertyChanged("OrderActionName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required numeric code. Its text form is OrderTIFName at Order 19.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=18)>  _
        Public Property OrderTIF() As Short
            Get
                Return Me.OrderTIFField
            End Get
            Set
                If (Me.OrderTIFField.Equals(value) <> true) Then
                    Me.OrderTIFField = value
                    Me.RaisePropertyChanged("OrderTIF")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=19)>  _
        Public Property OrderTIFName() As String
            Get
                Return Me.OrderTIFNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.OrderTIFNameField, value) <> true) Then
                    Me.OrderTIFNameField = value
                    Me.RaisePropertyChanged("OrderTIFName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required numeric code. Its text form is OrderTypeName at Order 21.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=20)>  _
        Public Property OrderType() As Short
            Get
                Return Me.OrderTypeField
            End Get
            Set
                If (Me.OrderTypeField.Equals(value) <> true) Then
                    Me.OrderTypeField = value
                    Me.RaisePropertyChanged("OrderType")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=21)>  _
        Public Property OrderTypeName() As String
            Get
                Return Me.OrderTypeNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.OrderTypeNameField, value) <> true) Then
                    Me.OrderTypeNameField = value
                    Me.RaisePropertyChanged("OrderTypeName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required numeric code. Its text form is OrderEventName at Order 23, the last element
        ''' written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=22)>  _
        Public Property OrderEvent() As Short
            Get
                Return Me.OrderEventField
            End Get
            Set
                If (Me.OrderEventField.Equals(value) <> true) Then
                    Me.OrderEventField = value
                    Me.RaisePropertyChanged("OrderEvent")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=23)>  _
        Public Property OrderEventName() As String
            Get
                Return Me.OrderEventNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.OrderEventNameField, value) <> true) Then
                    Me.OrderEventNameField = value
                    Me.RaisePropertyChanged("OrderEventName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by every data property setter after the field is updated. Handlers see the new
        ''' value. ExtensionData does not raise it.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when there are no handlers, so no null check is needed. Handlers
        ''' run synchronously on the setter's thread, before the setter returns. It is Protected so
        ''' derived classes can raise the event for their own members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Message contract with IsWrapped:=false. No extra wrapper element is added, and Body is
    ''' written directly into the SOAP body as an element named EliteTraderNewStrategy. That element
    ''' name is what identifies the call's payload.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderNewStrategyRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderNewStrategy", [Namespace]:="http://tradingservice.example/", Order:=0)>  _
        Public Body As EliteTraderNewStrategyRequestBody
        
        ''' <summary>
        ''' Leaves Body as Nothing. Assign a filled EliteTraderNewStrategyRequestBody before the
        ''' message is sent.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body reference as is. Later changes to that body object before sending
        ''' are seen in the message.
        ''' </summary>
        Public Sub New(ByVal Body As EliteTraderNewStrategyRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Public fields with no change notification, written in Order 0 to 3: sNirvanaID, sNirvanaPW,
    ''' sStrategyName, sError. With EmitDefaultValue:=false, any field left as Nothing is omitted.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tradingservice.example/")>  _
    Public Class EliteTraderNewStrategyRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sStrategyName As String
        
        ''' <summary>
        ''' The request carries an sError slot too. The response body has its own sError, which is
        ''' the one to read for the service's reply.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameter order follows the data member Order, so positional calls map one-to-one onto
        ''' the wire order.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal sStrategyName As String, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.sStrategyName = sStrategyName
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to EliteTraderNewStrategy. Its single body element is named
    ''' EliteTraderNewStrategyResponse, placed directly in the SOAP body because IsWrapped is false.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderNewStrategyResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderNewStrategyResponse", [Namespace]:="http://tradingservice.example/", Order:=0)>  _
        Public Body As EliteTraderNewStrategyResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As EliteTraderNewStrategyResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds the outcome of creating a strategy: a Boolean result followed by an optional error
    ''' string.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tradingservice.example/")>  _
    Public Class EliteTraderNewStrategyResponseBody
        
        ''' <summary>
        ''' EmitDefaultValue is left at its default, so False is written explicitly. IsRequired is
        ''' also left at its default, so a reply missing this element reads as False rather than
        ''' failing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderNewStrategyResult As Boolean
        
        ''' <summary>
        ''' Omitted when Nothing. A caller that sees a False result can read this field for the
        ''' accompanying text, if any was sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal EliteTraderNewStrategyResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.EliteTraderNewStrategyResult = EliteTraderNewStrategyResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Same shape as EliteTraderNewStrategyRequest, but the body element is named NewStrategy, so
    ''' it targets the unprefixed operation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class NewStrategyRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="NewStrategy", [Namespace]:="http://tradingservice.example/", Order:=0)>  _
        Public Body As NewStrategyRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As NewStrategyRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Field layout and wire order match EliteTraderNewStrategyRequestBody exactly. Only the
    ''' enclosing element name differs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tradingservice.example/")>  _
    Public Class NewStrategyRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sStrategyName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal sStrategyName As String, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.sStrategyName = sStrategyName
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to NewStrategy. Its body element is named NewStrategyResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class NewStrategyResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="NewStrategyResponse", [Namespace]:="http://tradingservice.example/", Order:=0)>  _
        Public Body As NewStrategyResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As NewStrategyResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Same layout as the prefixed response body: the result at Order 0, always emitted, then
    ''' sError, omitted when Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tradingservice.example/")>  _
    Public Class NewStrategyResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public NewStrategyResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal NewStrategyResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.NewStrategyResult = NewStrategyResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped message whose body element is EliteTraderGetStrategyNames and asks for the
    ''' strategy list.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderGetStrategyNamesRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderGetStrategyNames", [Namespace]:="http://tradingservice.example/", Order:=0)>  _
        Public Body As EliteTraderGetStrategyNamesRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As EliteTraderGetStrategyNamesRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' The request carries nStrategyCount, lStrategyIDs and lStrategyNames as well, and the
    ''' response carries the same three back, so these values travel in both directions. Nothing
    ''' here checks that nStrategyCount matches the length of either list.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tradingservice.example/")>  _
    Public Class EliteTraderGetStrategyNamesRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Written even when 0, because EmitDefaultValue is left at its default for this Integer.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyCount As Integer
        
        ''' <summary>
        ''' ArrayOfInt and ArrayOfString are serialized as their own elements. When left as Nothing,
        ''' they are omitted from the request.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public lStrategyIDs As ArrayOfInt
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public lStrategyNames As ArrayOfString
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores each argument reference as given. The lists are not copied.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyCount As Integer, ByVal lStrategyIDs As ArrayOfInt, ByVal lStrategyNames As ArrayOfString, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyCount = nStrategyCount
            Me.lStrategyIDs = lStrategyIDs
            Me.lStrategyNames = lStrategyNames
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to EliteTraderGetStrategyNames, with body element EliteTraderGetStrategyNamesResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderGetStrategyNamesResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderGetStrategyNamesResponse", [Namespace]:="http://tradingservice.example/", Order:=0)>  _
        Public Body As EliteTraderGetStrategyNamesResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As EliteTraderGetStrategyNamesResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Wire order is the result, nStrategyCount, lStrategyIDs, lStrategyNames, then sError. The
    ''' result and count are always written, and the lists and error are only written when not
    ''' Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tradingservice.example/")>  _
    Public Class EliteTraderGetStrategyNamesResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderGetStrategyNamesResult As Boolean
        
        ''' <summary>
        ''' A missing element reads back as 0, since the member is not marked required.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nStrategyCount As Integer
        
        ''' <summary>
        ''' Read this together with lStrategyNames. The code sets no rule that the two lists have
        ''' equal length or matching positions.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public lStrategyIDs As ArrayOfInt
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public lStrategyNames As ArrayOfString
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal EliteTraderGetStrategyNamesResult As Boolean, ByVal nStrategyCount As Integer, ByVal lStrategyIDs As ArrayOfInt, ByVal lStrategyNames As ArrayOfString, ByVal sError As String)
            MyBase.New
            Me.EliteTraderGetStrategyNamesResult = EliteTraderGetStrategyNamesResult
            Me.nStrategyCount = nStrategyCount
            Me.lStrategyIDs = lStrategyIDs
            Me.lStrategyNames = lStrategyNames
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Unprefixed form of the strategy-names request. Its body element is GetStrategyNames.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetStrategyNamesRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetStrategyNames", [Namespace]:="http://tradingservice.example/", Order:=0)>  _
        Public Body As GetStrategyNamesRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetStrategyNamesRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Same fields and Order as EliteTraderGetStrategyNamesRequestBody, including the list and
    ''' count slots sent in the request.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tradingservice.example/")>  _
    Public Class GetStrategyNamesRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Always emitted, with 0 when unset, since EmitDefaultValue is not turned off.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyCount As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public lStrategyIDs As ArrayOfInt
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public lStrategyNames As ArrayOfString
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyCount As Integer, ByVal lStrategyIDs As ArrayOfInt, ByVal lStrategyNames As ArrayOfString, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyCount = nStrategyCount
            Me.lStrategyIDs = lStrategyIDs
            Me.lStrategyNames = lStrategyNames
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to GetStrategyNames. Its body element is GetStrategyNamesResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetStrategyNamesResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetStrategyNamesResponse", [Namespace]:="http://tradingservice.example/", Order:=0)>  _
        Public Body As GetStrategyNamesResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetStrategyNamesResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Mirrors EliteTraderGetStrategyNamesResponseBody field for field. Only the result field's
    ''' name differs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tradingservice.example/")>  _
    Public Class GetStrategyNamesResponseBody
        
        ''' <summary>
        ''' False is written explicitly, and a missing element leaves it False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public GetStrategyNamesResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nStrategyCount As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public lStrategyIDs As ArrayOfInt
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public lStrategyNames As ArrayOfString
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetStrategyNamesResult As Boolean, ByVal nStrategyCount As Integer, ByVal lStrategyIDs As ArrayOfInt, ByVal lStrategyNames As ArrayOfString, ByVal sError As String)
            MyBase.New
            Me.GetStrategyNamesResult = GetStrategyNamesResult
            Me.nStrategyCount = nStrategyCount
            Me.lStrategyIDs = lStrategyIDs
            Me.lStrategyNames = lStrategyNames
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped message with body element EliteTraderGetStrategies. Unlike the names calls, it
    ''' carries strategies as a single CStrategyName array instead of parallel ID and name lists.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderGetStrategiesRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderGetStrategies", [Namespace]:="http://tradingservice.example/", Order:=0)>  _
        Public Body As EliteTraderGetStrategiesRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As EliteTraderGetStrategiesRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Written in Order 0 to 3: sNirvanaID, sNirvanaPW, lStrategies, sError. Each is omitted when
    ''' Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tradingservice.example/")>  _
    Public Class EliteTraderGetStrategiesRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' A Nothing array is omitted. A zero-length array is not the default, so it is still
        ''' written as an empty element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public lStrategies() As CStrategyName
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arrays are reference types, so this keeps the caller's array rather than a copy. Element
        ''' changes made before sending appear in the message.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal lStrategies() As CStrategyName, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.lStrategies = lStrategies
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to EliteTraderGetStrategies, whose body element is named
    ''' EliteTraderGetStrategiesResponse and sits directly in the SOAP body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderGetStrategiesResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderGetStrategiesResponse", [Namespace]:="http://tradingservice.example/", Order:=0)>  _
        Public Body As EliteTraderGetStrategiesResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given response body reference, with no copying or checking.
        ''' </summary>
        Public Sub New(ByVal Body As EliteTraderGetStrategiesResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
End Namespace
