' Defines the SOAP messages exchanged with a web service that saves trading positions and orders
' and receives upload-status reports, using WCF message contracts and data contracts. A caller
' fills a *RequestBody data contract, wraps it in the matching *Request message contract, and WCF
' writes that body as the single child element of the SOAP Body, named after the operation.
' Replies come back as *Response message contracts whose *ResponseBody holds a Boolean result and
' an sError string. The classes hold no shared state and have no logic beyond field assignment.
' Member Order values and element names fix the XML layout the service expects, so they must stay
' in step with the service's contract.
Imports System
Imports System.Diagnostics
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace ETWebService
    
    ''' <summary>
    ''' Data contract for the EliteTraderSavePosition call: 22 public fields serialized as elements
    ''' in the service's namespace, in the sequence given by Order 0 to 21. Its member list, names
    ''' and order are identical to SavePositionRequestBody, so an edit made to one of the two
    ''' probably has to be mirrored in the other. DebuggerStepThrough makes the debugger step over
    ''' these constructors, and EditorBrowsable Advanced hides the type from default IntelliSense
    ''' lists.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class EliteTraderSavePositionRequestBody
        
        ''' <summary>
        ''' With EmitDefaultValue false, a string left as Nothing is left out of the XML entirely
        ''' instead of being sent as a nil element. The service then sees the element as missing,
        ''' which is not the same thing as receiving an empty string.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Value-type members without EmitDefaultValue false are always written. An unset
        ''' nStrategyID therefore reaches the service as 0 and cannot be told apart from a real 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sBrokerName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sAccountName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sSymbol As String
        
        ''' <summary>
        ''' Short is sent as xs:short, so any code stored here must fit in -32768 to 32767. The
        ''' meaning of the number is fixed by the service, not by this class.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public nSymbolType As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public sCountry As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public sExchange As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public nFundingStyle As Short
        
        ''' <summary>
        ''' An unset Date is sent as Date.MinValue rather than being omitted, because this member
        ''' always serializes. The DateTimeKind of the assigned value decides whether a time-zone
        ''' offset appears in the XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)>  _
        Public dEntryDate As Date
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)>  _
        Public dExitDate As Date
        
        ''' <summary>
        ''' Prices, equity and profit/loss figures are Doubles and are always sent. A zero here is
        ''' transmitted as 0, not left out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)>  _
        Public nEntryPrice As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=13)>  _
        Public nExitPrice As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=14)>  _
        Public nEntryEquity As Double
        
        ''' <summary>
        ''' Quantities are Single, which holds only about 7 significant digits. For example,
        ''' 123456789 assigned here is stored and sent as 123456792, the nearest Single value
        ''' (spacing 8 at that size). Fractional quantities are also approximated in binary.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=15)>  _
        Public nCloseableQuantity As Single
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=16)>  _
        Public nPendingBuyQuantity As Single
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=17)>  _
        Public nPendingSellQuantity As Single
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=18)>  _
        Public nLastExecutionPrice As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=19)>  _
        Public nCurrentPL As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=20)>  _
        Public nRealizedPL As Double
        
        ''' <summary>
        ''' sError is a member of the request body as well as the response body, so it travels in
        ''' both directions. It is omitted from the request when it is Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=21)>  _
        Public sError As String
        
        ''' <summary>
        ''' Leaves every field at its default: strings Nothing (and so omitted), numbers 0, and
        ''' Date.MinValue. Callers can then set only the fields they need.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns each argument to the same-named field. The parameter order matches the
        ''' serialization Order. Several neighbouring parameters share a type, for example
        ''' dEntryDate/dExitDate, nEntryPrice/nExitPrice, and the three Single quantities.
        ''' Reordering them, or passing positional arguments in the wrong order, still compiles but
        ''' swaps the values silently.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sBrokerName As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal nSymbolType As Short, ByVal sCountry As String, ByVal sExchange As String, ByVal nFundingStyle As Short, ByVal dEntryDate As Date, ByVal dExitDate As Date, ByVal nEntryPrice As Double, ByVal nExitPrice As Double, ByVal nEntryEquity As Double, ByVal nCloseableQuantity As Single, ByVal nPendingBuyQuantity As Single, ByVal nPendingSellQuantity As Single, ByVal nLastExecutionPrice As Double, ByVal nCurrentPL As Double, ByVal nRealizedPL As Double, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sBrokerName = sBrokerName
            Me.sAccountName = sAccountName
            Me.sSymbol = sSymbol
            Me.nSymbolType = nSymbolType
            Me.sCountry = sCountry
            Me.sExchange = sExchange
            Me.nFundingStyle = nFundingStyle
            Me.dEntryDate = dEntryDate
            Me.dExitDate = dExitDate
            Me.nEntryPrice = nEntryPrice
            Me.nExitPrice = nExitPrice
            Me.nEntryEquity = nEntryEquity
            Me.nCloseableQuantity = nCloseableQuantity
            Me.nPendingBuyQuantity = nPendingBuyQuantity
            Me.nPendingSellQuantity = nPendingSellQuantity
            Me.nLastExecutionPrice = nLastExecutionPrice
            Me.nCurrentPL = nCurrentPL
            Me.nRealizedPL = nRealizedPL
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' With IsWrapped false, WCF adds no operation wrapper element. The single Body member becomes
    ''' the direct child of the SOAP Body, under the name given in its MessageBodyMember attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderSavePositionResponse
        
        ''' <summary>
        ''' The element name EliteTraderSavePositionResponse and the namespace must match the
        ''' service's reply exactly. If they do not, WCF will not bind the incoming element to this
        ''' member and Body stays Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderSavePositionResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As EliteTraderSavePositionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As EliteTraderSavePositionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply payload for EliteTraderSavePosition: a Boolean outcome at Order 0, followed by an
    ''' optional sError string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class EliteTraderSavePositionResponseBody
        
        ''' <summary>
        ''' Always serialized. If the element is absent on receipt, deserialization leaves the
        ''' default False, so a caller cannot tell a missing result from a reported failure.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderSavePositionResult As Boolean
        
        ''' <summary>
        ''' Text returned by the service alongside the result. It stays Nothing when the reply
        ''' carries no sError element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal EliteTraderSavePositionResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.EliteTraderSavePositionResult = EliteTraderSavePositionResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for the SavePosition operation. Unwrapped, so the outgoing SOAP Body holds
    ''' exactly the Body element named below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SavePositionRequest
        
        ''' <summary>
        ''' Naming this element SavePosition makes it the operation element the service dispatches
        ''' on. Renaming it changes which operation the message appears to target.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SavePosition", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As SavePositionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As SavePositionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract for SavePosition, with the same 22 members, types and Order values as
    ''' EliteTraderSavePositionRequestBody. Only the surrounding message element name differs
    ''' between the two calls.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SavePositionRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sBrokerName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sAccountName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sSymbol As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public nSymbolType As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public sCountry As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public sExchange As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public nFundingStyle As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)>  _
        Public dEntryDate As Date
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)>  _
        Public dExitDate As Date
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)>  _
        Public nEntryPrice As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=13)>  _
        Public nExitPrice As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=14)>  _
        Public nEntryEquity As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=15)>  _
        Public nCloseableQuantity As Single
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=16)>  _
        Public nPendingBuyQuantity As Single
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=17)>  _
        Public nPendingSellQuantity As Single
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=18)>  _
        Public nLastExecutionPrice As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=19)>  _
        Public nCurrentPL As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=20)>  _
        Public nRealizedPL As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=21)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies each argument into its field, one to one, with no checks. Nothing, zero, negative
        ''' and duplicate values are all passed through unchanged to the serialized message.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sBrokerName As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal nSymbolType As Short, ByVal sCountry As String, ByVal sExchange As String, ByVal nFundingStyle As Short, ByVal dEntryDate As Date, ByVal dExitDate As Date, ByVal nEntryPrice As Double, ByVal nExitPrice As Double, ByVal nEntryEquity As Double, ByVal nCloseableQuantity As Single, ByVal nPendingBuyQuantity As Single, ByVal nPendingSellQuantity As Single, ByVal nLastExecutionPrice As Double, ByVal nCurrentPL As Double, ByVal nRealizedPL As Double, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sBrokerName = sBrokerName
            Me.sAccountName = sAccountName
            Me.sSymbol = sSymbol
            Me.nSymbolType = nSymbolType
            Me.sCountry = sCountry
            Me.sExchange = sExchange
            Me.nFundingStyle = nFundingStyle
            Me.dEntryDate = dEntryDate
            Me.dExitDate = dExitDate
            Me.nEntryPrice = nEntryPrice
            Me.nExitPrice = nExitPrice
            Me.nEntryEquity = nEntryEquity
            Me.nCloseableQuantity = nCloseableQuantity
            Me.nPendingBuyQuantity = nPendingBuyQuantity
            Me.nPendingSellQuantity = nPendingSellQuantity
            Me.nLastExecutionPrice = nLastExecutionPrice
            Me.nCurrentPL = nCurrentPL
            Me.nRealizedPL = nRealizedPL
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for SavePosition. Unwrapped, so its Body member binds to the
    ''' SavePositionResponse element directly under the SOAP Body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SavePositionResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SavePositionResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As SavePositionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As SavePositionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries the SavePosition outcome and optional error text, in the same layout as
    ''' EliteTraderSavePositionResponseBody.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SavePositionResponseBody
        
        ''' <summary>
        ''' Always written, and read back as False when absent. Check sError as well before treating
        ''' False as a definite refusal.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public SavePositionResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SavePositionResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.SavePositionResult = SavePositionResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for the EliteTraderSaveOrder3 operation. Its Body element is written
    ''' directly under the SOAP Body without an extra wrapper.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderSaveOrder3Request
        
        ''' <summary>
        ''' This element name selects the EliteTraderSaveOrder3 operation on the service side, so it
        ''' must match the service's operation element exactly.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderSaveOrder3", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As EliteTraderSaveOrder3RequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As EliteTraderSaveOrder3RequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Order payload of 27 members at Order 0 to 26. It has the same members, types and order as
    ''' SaveOrderRequestBody. Unlike the position bodies, it names the broker field sBroker, and it
    ''' adds order-specific fields such as sOrderNumber and the order-type codes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class EliteTraderSaveOrder3RequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' The element is named sBroker here but sBrokerName in the position bodies. Each member
        ''' name is its XML element name, so the two cannot be unified without changing the wire
        ''' format.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sBroker As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sAccountName As String
        
        ''' <summary>
        ''' The order number is a string, so leading zeros or letters survive unchanged. A Nothing
        ''' value is omitted from the XML altogether.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sOrderNumber As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public sSymbol As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public nSymbolType As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public sCountry As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=9)>  _
        Public sExchange As String
        
        ''' <summary>
        ''' Boolean members always serialize. An unset bInPosition is sent as False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)>  _
        Public bInPosition As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)>  _
        Public nEquity As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)>  _
        Public dOrderDate As Date
        
        ''' <summary>
        ''' nOrderType, nOrderAction, nTimeInForce, nFundingStyle and nOrderEvent are all Short
        ''' codes, sent as numbers and always written. An unset one is sent as 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=13)>  _
        Public nOrderType As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=14)>  _
        Public nOrderAction As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=15)>  _
        Public nTimeInForce As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=16)>  _
        Public nFundingStyle As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=17)>  _
        Public nOrderEvent As Short
        
        ''' <summary>
        ''' Single quantity, with the same roughly 7-significant-digit precision as the position
        ''' quantities. For example, 16777217 is sent as 16777216.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=18)>  _
        Public nQuantity As Single
        
        ''' <summary>
        ''' Limit, stop, trail offset, commission and execution price are Doubles that always
        ''' serialize. An order type that does not use a price still sends that price as 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=19)>  _
        Public nLimitPrice As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=20)>  _
        Public nStopPrice As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=21)>  _
        Public nTrailOffset As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=22)>  _
        Public nCommission As Double
        
        ''' <summary>
        ''' Always written. Before an execution has happened, an unset dExecutionDate goes out as
        ''' Date.MinValue.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=23)>  _
        Public dExecutionDate As Date
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=24)>  _
        Public nExecutionPrice As Double
        
        ''' <summary>
        ''' Free-text message that is omitted when Nothing. It is distinct from sError, which
        ''' follows it at Order 26.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=25)>  _
        Public sMessage As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=26)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Positional constructor taking 27 arguments in serialization order. Many adjacent
        ''' parameters share Short or Double types, so misplaced arguments compile without warning.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal sOrderNumber As String, ByVal sSymbol As String, ByVal nSymbolType As Short, ByVal sCountry As String, ByVal sExchange As String, ByVal bInPosition As Boolean, ByVal nEquity As Double, ByVal dOrderDate As Date, ByVal nOrderType As Short, ByVal nOrderAction As Short, ByVal nTimeInForce As Short, ByVal nFundingStyle As Short, ByVal nOrderEvent As Short, ByVal nQuantity As Single, ByVal nLimitPrice As Double, ByVal nStopPrice As Double, ByVal nTrailOffset As Double, ByVal nCommission As Double, ByVal dExecutionDate As Date, ByVal nExecutionPrice As Double, ByVal sMessage As String, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.sOrderNumber = sOrderNumber
            Me.sSymbol = sSymbol
            Me.nSymbolType = nSymbolType
            Me.sCountry = sCountry
            Me.sExchange = sExchange
            Me.bInPosition = bInPosition
            Me.nEquity = nEquity
            Me.dOrderDate = dOrderDate
            Me.nOrderType = nOrderType
            Me.nOrderAction = nOrderAction
            Me.nTimeInForce = nTimeInForce
            Me.nFundingStyle = nFundingStyle
            Me.nOrderEvent = nOrderEvent
            Me.nQuantity = nQuantity
            Me.nLimitPrice = nLimitPrice
            Me.nStopPrice = nStopPrice
            Me.nTrailOffset = nTrailOffset
            Me.nCommission = nCommission
            Me.dExecutionDate = dExecutionDate
            Me.nExecutionPrice = nExecutionPrice
            Me.sMessage = sMessage
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for EliteTraderSaveOrder3, unwrapped so its Body binds straight to the named
    ''' response element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderSaveOrder3Response
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderSaveOrder3Response", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As EliteTraderSaveOrder3ResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As EliteTraderSaveOrder3ResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply payload for EliteTraderSaveOrder3: a Boolean outcome followed by an optional sError
    ''' string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class EliteTraderSaveOrder3ResponseBody
        
        ''' <summary>
        ''' Always serialized, and False by default when the element is absent on receipt.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderSaveOrder3Result As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal EliteTraderSaveOrder3Result As Boolean, ByVal sError As String)
            MyBase.New
            Me.EliteTraderSaveOrder3Result = EliteTraderSaveOrder3Result
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for the SaveOrder operation. Its Body element is the operation element under
    ''' the SOAP Body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SaveOrderRequest
        
        ''' <summary>
        ''' The element name SaveOrder routes the message to that operation. It must differ from
        ''' EliteTraderSaveOrder3 even though both carry identically shaped bodies.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SaveOrder", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As SaveOrderRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As SaveOrderRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract for SaveOrder. It is member-for-member the same as
    ''' EliteTraderSaveOrder3RequestBody, so the serialized children are identical and only the
    ''' enclosing element name differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SaveOrderRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sBroker As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sAccountName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sOrderNumber As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public sSymbol As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public nSymbolType As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public sCountry As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=9)>  _
        Public sExchange As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)>  _
        Public bInPosition As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)>  _
        Public nEquity As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)>  _
        Public dOrderDate As Date
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=13)>  _
        Public nOrderType As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=14)>  _
        Public nOrderAction As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=15)>  _
        Public nTimeInForce As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=16)>  _
        Public nFundingStyle As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=17)>  _
        Public nOrderEvent As Short
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=18)>  _
        Public nQuantity As Single
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=19)>  _
        Public nLimitPrice As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=20)>  _
        Public nStopPrice As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=21)>  _
        Public nTrailOffset As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=22)>  _
        Public nCommission As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=23)>  _
        Public dExecutionDate As Date
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=24)>  _
        Public nExecutionPrice As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=25)>  _
        Public sMessage As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=26)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Straight field-by-field copy of 27 arguments with no validation. Any value the caller
        ''' passes is sent as-is.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal sOrderNumber As String, ByVal sSymbol As String, ByVal nSymbolType As Short, ByVal sCountry As String, ByVal sExchange As String, ByVal bInPosition As Boolean, ByVal nEquity As Double, ByVal dOrderDate As Date, ByVal nOrderType As Short, ByVal nOrderAction As Short, ByVal nTimeInForce As Short, ByVal nFundingStyle As Short, ByVal nOrderEvent As Short, ByVal nQuantity As Single, ByVal nLimitPrice As Double, ByVal nStopPrice As Double, ByVal nTrailOffset As Double, ByVal nCommission As Double, ByVal dExecutionDate As Date, ByVal nExecutionPrice As Double, ByVal sMessage As String, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.sOrderNumber = sOrderNumber
            Me.sSymbol = sSymbol
            Me.nSymbolType = nSymbolType
            Me.sCountry = sCountry
            Me.sExchange = sExchange
            Me.bInPosition = bInPosition
            Me.nEquity = nEquity
            Me.dOrderDate = dOrderDate
            Me.nOrderType = nOrderType
            Me.nOrderAction = nOrderAction
            Me.nTimeInForce = nTimeInForce
            Me.nFundingStyle = nFundingStyle
            Me.nOrderEvent = nOrderEvent
            Me.nQuantity = nQuantity
            Me.nLimitPrice = nLimitPrice
            Me.nStopPrice = nStopPrice
            Me.nTrailOffset = nTrailOffset
            Me.nCommission = nCommission
            Me.dExecutionDate = dExecutionDate
            Me.nExecutionPrice = nExecutionPrice
            Me.sMessage = sMessage
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for SaveOrder. Unwrapped, with its Body bound to the SaveOrderResponse
    ''' element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SaveOrderResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SaveOrderResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As SaveOrderResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As SaveOrderResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply payload for SaveOrder: a Boolean outcome followed by an optional sError string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SaveOrderResponseBody
        
        ''' <summary>
        ''' Always written, and reads as False if the reply lacks this element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public SaveOrderResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SaveOrderResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.SaveOrderResult = SaveOrderResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for the UploadStatus operation. It is the smallest request here, carrying
    ''' only the identifying strings, the strategy id, the status and sError.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class UploadStatusRequest
        
        ''' <summary>
        ''' The element name UploadStatus selects the operation, and the Body is serialized directly
        ''' beneath the SOAP Body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UploadStatus", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As UploadStatusRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As UploadStatusRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract of five members at Order 0 to 4. It shares its leading sNirvanaID, sNirvanaPW
    ''' and nStrategyID members with every other request body here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class UploadStatusRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Enum-typed member without EmitDefaultValue false, so it is always sent. Left unset, it
        ''' carries the enum's zero value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nStatus As eUploadStatus
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the five arguments to their fields in serialization order.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal nStatus As eUploadStatus, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.nStatus = nStatus
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for UploadStatus. Unwrapped, so its single Body member maps directly to the
    ''' named response element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class UploadStatusResponse
        
        ''' <summary>
        ''' Binds the UploadStatusResponse element. A reply whose element name or namespace differs
        ''' leaves Body as Nothing instead of raising an error here.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UploadStatusResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As UploadStatusResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As UploadStatusResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
End Namespace
