' Defines the SOAP message shapes a client uses for the subscription, open-position and
' closed-position calls, and for the response to the subscribed-orders call, in the service
' namespace declared on each attribute. Every call has an outer message class with one Body field
' and an inner data class holding the parameters in a fixed element order. Because the outer
' classes are unwrapped, the Body element itself becomes the direct child of the SOAP body, under
' the element name given in its attribute. Fields marked EmitDefaultValue false disappear from the
' XML when they are Nothing, while Boolean, Integer and Date fields are always written.
Namespace ETWebService
    
    ''' <summary>
    ''' Response message for the subscribed-orders call; IsWrapped false means no extra wrapper
    ''' element is added, so the Body field below is the whole payload of the SOAP body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SubscribedOrdersResponse
        
        ''' <summary>
        ''' Element name and namespace here must match what the service sends, or deserialization
        ''' leaves Body as Nothing rather than failing on the name.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SubscribedOrdersResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As VTBrokerageEngine100.ETWebService.SubscribedOrdersResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the supplied body by reference; passing Nothing gives a message whose body is
        ''' absent.
        ''' </summary>
        Public Sub New(ByVal Body As VTBrokerageEngine100.ETWebService.SubscribedOrdersResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries the returned values of the subscribed-orders call: a success flag, the order list
    ''' and an error text, serialized in that order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SubscribedOrdersResponseBody
        
        ''' <summary>
        ''' Order 0 and no EmitDefaultValue setting, so this flag is always sent, and a False result
        ''' still appears in the XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public SubscribedOrdersResult As Boolean
        
        ''' <summary>
        ''' Omitted from the XML when Nothing, so a reply with no element yields Nothing here rather
        ''' than an empty array; callers must test for Nothing before reading Length.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lOrders() As VTBrokerageEngine100.ETWebService.ETOrder
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns all three fields directly; the array reference is kept, not copied, so later
        ''' changes to the caller's array are visible through this object.
        ''' </summary>
        Public Sub New(ByVal SubscribedOrdersResult As Boolean, ByVal lOrders() As VTBrokerageEngine100.ETWebService.ETOrder, ByVal sError As String)
            MyBase.New
            Me.SubscribedOrdersResult = SubscribedOrdersResult
            Me.lOrders = lOrders
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for the open-positions call; as with the other unwrapped messages, the Body
    ''' class is serialized straight into the SOAP body under the element name OpenPositions.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class OpenPositionsRequest
        
        ''' <summary>
        ''' Order 0 is the only body member, so the element name is the sole thing identifying the
        ''' operation payload on the wire.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="OpenPositions", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As VTBrokerageEngine100.ETWebService.OpenPositionsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As VTBrokerageEngine100.ETWebService.OpenPositionsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Parameters of the open-positions request, in wire order: sNirvanaID, sNirvanaPW,
    ''' nStrategyID, dAsOf, lPositions, sError. Reordering the Order values changes the element
    ''' sequence the service receives.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class OpenPositionsRequestBody
        
        ''' <summary>
        ''' String fields with EmitDefaultValue false are left out entirely when Nothing, which
        ''' differs from sending an empty element; an empty string is still sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Integer with default emission, so a value of 0 is still written; the service cannot tell
        ''' an unset strategy from strategy 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Always serialized; a Date left at its default becomes Date.MinValue in the XML rather
        ''' than being omitted, so callers should set it explicitly.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public dAsOf As Date
        
        ''' <summary>
        ''' The request also has slots for lPositions and sError, matching the fields in
        ''' OpenPositionsResponseBody; they may be left as Nothing, in which case neither element is
        ''' sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public lPositions() As VTBrokerageEngine100.ETWebService.ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the six parameters in the same order as their DataMember Order values, which
        ''' makes it easy to check the two against each other when the contract changes.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal dAsOf As Date, ByVal lPositions() As VTBrokerageEngine100.ETWebService.ETPosition, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.dAsOf = dAsOf
            Me.lPositions = lPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for the open-positions call, named OpenPositionsResponse on the wire.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class OpenPositionsResponse
        
        ''' <summary>
        ''' Same pattern as the other responses: one body member at Order 0, unwrapped, so the data
        ''' class below is the root of the reply payload.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="OpenPositionsResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As VTBrokerageEngine100.ETWebService.OpenPositionsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As VTBrokerageEngine100.ETWebService.OpenPositionsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply data for open positions: the Boolean result first, then the position list and error
    ''' text, each of which may be missing from the XML.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class OpenPositionsResponseBody
        
        ''' <summary>
        ''' Result flag always present in the XML; when the reply omits it, deserialization leaves
        ''' False, the Boolean default.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public OpenPositionsResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lPositions() As VTBrokerageEngine100.ETWebService.ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Like the other body constructors, stores the array reference as given; passing Nothing
        ''' for lPositions or sError leaves those elements out when serialized.
        ''' </summary>
        Public Sub New(ByVal OpenPositionsResult As Boolean, ByVal lPositions() As VTBrokerageEngine100.ETWebService.ETPosition, ByVal sError As String)
            MyBase.New
            Me.OpenPositionsResult = OpenPositionsResult
            Me.lPositions = lPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for the subscribed-open-positions call, serialized under the element name
    ''' SubscribedOpenPositions.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SubscribedOpenPositionsRequest
        
        ''' <summary>
        ''' The element name differs from OpenPositions only by its prefix, so sending the wrong
        ''' request class reaches a different operation payload.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SubscribedOpenPositions", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As VTBrokerageEngine100.ETWebService.SubscribedOpenPositionsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As VTBrokerageEngine100.ETWebService.SubscribedOpenPositionsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Parameters for subscribed open positions; unlike OpenPositionsRequestBody it has no strategy
    ''' field, so dAsOf moves up to Order 2 and every later field shifts down by one.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SubscribedOpenPositionsRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Written even when left at Date.MinValue, because no EmitDefaultValue false is set on it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public dAsOf As Date
        
        ''' <summary>
        ''' Optional in the XML: Nothing means no lPositions element is sent, while a zero-length
        ''' array is still written as an empty element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public lPositions() As VTBrokerageEngine100.ETWebService.ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameter order follows the field Order values, with no strategy argument between
        ''' sNirvanaPW and dAsOf.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal dAsOf As Date, ByVal lPositions() As VTBrokerageEngine100.ETWebService.ETPosition, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.dAsOf = dAsOf
            Me.lPositions = lPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for subscribed open positions, unwrapped and named
    ''' SubscribedOpenPositionsResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SubscribedOpenPositionsResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SubscribedOpenPositionsResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As VTBrokerageEngine100.ETWebService.SubscribedOpenPositionsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As VTBrokerageEngine100.ETWebService.SubscribedOpenPositionsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply data for subscribed open positions, with the same three-field layout as
    ''' OpenPositionsResponseBody but a differently named result flag.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SubscribedOpenPositionsResponseBody
        
        ''' <summary>
        ''' The DataContract serializer matches elements by member name, so this field only fills
        ''' when the reply element is named SubscribedOpenPositionsResult; a mismatch leaves it
        ''' False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public SubscribedOpenPositionsResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lPositions() As VTBrokerageEngine100.ETWebService.ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SubscribedOpenPositionsResult As Boolean, ByVal lPositions() As VTBrokerageEngine100.ETWebService.ETPosition, ByVal sError As String)
            MyBase.New
            Me.SubscribedOpenPositionsResult = SubscribedOpenPositionsResult
            Me.lPositions = lPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for the subscribed-closed-positions call, carried under the element name
    ''' SubscribedClosedPositions.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SubscribedClosedPositionsRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SubscribedClosedPositions", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As VTBrokerageEngine100.ETWebService.SubscribedClosedPositionsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As VTBrokerageEngine100.ETWebService.SubscribedClosedPositionsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Same five fields and Order values as SubscribedOpenPositionsRequestBody; only the enclosing
    ''' element name in the request message tells the two calls apart.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SubscribedClosedPositionsRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public dAsOf As Date
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public lPositions() As VTBrokerageEngine100.ETWebService.ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Field-by-field assignment; string parameters that are Nothing stay Nothing and are then
        ''' omitted from the request rather than sent empty.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal dAsOf As Date, ByVal lPositions() As VTBrokerageEngine100.ETWebService.ETPosition, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.dAsOf = dAsOf
            Me.lPositions = lPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for subscribed closed positions, unwrapped and named
    ''' SubscribedClosedPositionsResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SubscribedClosedPositionsResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SubscribedClosedPositionsResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As VTBrokerageEngine100.ETWebService.SubscribedClosedPositionsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As VTBrokerageEngine100.ETWebService.SubscribedClosedPositionsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply data for subscribed closed positions: result flag at Order 0, then lPositions and
    ''' sError, the latter two omitted by the sender when empty and read as Nothing here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SubscribedClosedPositionsResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public SubscribedClosedPositionsResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lPositions() As VTBrokerageEngine100.ETWebService.ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SubscribedClosedPositionsResult As Boolean, ByVal lPositions() As VTBrokerageEngine100.ETWebService.ETPosition, ByVal sError As String)
            MyBase.New
            Me.SubscribedClosedPositionsResult = SubscribedClosedPositionsResult
            Me.lPositions = lPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for the subscriptions call, serialized under the element name Subscriptions.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SubscriptionsRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="Subscriptions", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As VTBrokerageEngine100.ETWebService.SubscriptionsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As VTBrokerageEngine100.ETWebService.SubscriptionsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Parameters for the subscriptions call; it takes no date or strategy number, only sNirvanaID,
    ''' sNirvanaPW, a strategy-name list and an error text.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SubscriptionsRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Array of CStrategyName instead of positions; like the other arrays it is dropped from
        ''' the XML when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public lStrategies() As VTBrokerageEngine100.ETWebService.CStrategyName
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal lStrategies() As VTBrokerageEngine100.ETWebService.CStrategyName, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.lStrategies = lStrategies
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for the subscriptions call, named SubscriptionsResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SubscriptionsResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SubscriptionsResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As VTBrokerageEngine100.ETWebService.SubscriptionsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As VTBrokerageEngine100.ETWebService.SubscriptionsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply data for the subscriptions call: the result flag, the strategy-name list and the error
    ''' text, in that element order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SubscriptionsResponseBody
        
        ''' <summary>
        ''' Always emitted, so a reply carrying False is indistinguishable here from one where the
        ''' element was missing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public SubscriptionsResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lStrategies() As VTBrokerageEngine100.ETWebService.CStrategyName
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the flag, array reference and error text unchanged; nothing is validated, so a
        ''' True result may still come with a Nothing list.
        ''' </summary>
        Public Sub New(ByVal SubscriptionsResult As Boolean, ByVal lStrategies() As VTBrokerageEngine100.ETWebService.CStrategyName, ByVal sError As String)
            MyBase.New
            Me.SubscriptionsResult = SubscriptionsResult
            Me.lStrategies = lStrategies
            Me.sError = sError
        End Sub
    End Class
    
End Namespace
