' Defines the SOAP message and data contracts that a WCF client uses to call a remote service's
' position-check and trade-count operations, mostly as request and response pairs. Each request
' class is an unwrapped message contract whose single Body field becomes the operation element in
' the SOAP body. That Body is a data contract that lists the call's parameters in a fixed Order.
' Each response Body holds a Boolean result flag, a payload of position arrays or a trade count,
' and sError text. None of the classes contain logic: a caller fills a Body, wraps it in the
' request class, and reads fields back from the response Body after the call.
Namespace ETWebService
    
    ''' <summary>
    ''' Reply body for an upload-status call. The Order 0 Boolean is written even when False,
    ''' because no EmitDefaultValue setting turns that off. sError at Order 1 is left out of the XML
    ''' whenever it is Nothing. DebuggerStepThrough makes the debugger step over these constructors,
    ''' and EditorBrowsable Advanced can hide the type from IntelliSense in editors that honour that
    ''' setting.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class UploadStatusResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public UploadStatusResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        ''' <summary>
        ''' Leaves UploadStatusResult False and sError Nothing, so an instance serialized unchanged
        ''' produces only the result element.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets both members with no checks, so passing Nothing for sError simply keeps that
        ''' element out of the XML.
        ''' </summary>
        Public Sub New(ByVal UploadStatusResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.UploadStatusResult = UploadStatusResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for the EliteTraderVerifyOpenPositions operation. With IsWrapped false, no
    ''' extra wrapper element is added around the body members. The Body's own XML element, named by
    ''' the MessageBodyMemberAttribute below, is therefore the operation element the service reads.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class EliteTraderVerifyOpenPositionsRequest
        
        ''' <summary>
        ''' The Name and Namespace here fix the element name on the wire, independent of the .NET
        ''' field name Body. Changing either changes the XML the service receives.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderVerifyOpenPositions", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As EliteTraderVerifyOpenPositionsRequestBody
        
        ''' <summary>
        ''' Body starts as Nothing, so a caller using this constructor must assign Body before the
        ''' message is used.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body by reference, so later changes to that object are seen through
        ''' this message.
        ''' </summary>
        Public Sub New(ByVal Body As EliteTraderVerifyOpenPositionsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Parameter set for EliteTraderVerifyOpenPositions, written in Order 0 to 7. The Order values,
    ''' not the position of a field in the source, decide element order, so moving a field here
    ''' changes nothing but changing an Order number changes the XML. Worked example: if sNirvanaID
    ''' and sNirvanaPW are set, nStrategyID is 12 and sBroker is Nothing, elements for Orders 0, 1
    ''' and 2 are written, Order 3 is skipped, and output continues at Order 4.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class EliteTraderVerifyOpenPositionsRequestBody
        
        ''' <summary>
        ''' Like every string member marked EmitDefaultValue false, this field is left out of the
        ''' XML entirely when it is Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' An Integer with no EmitDefaultValue setting, so 0 is still sent. On the wire, an ID that
        ''' was never set looks the same as an explicit 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sBroker As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sAccountName As String
        
        ''' <summary>
        ''' A Nothing array is left out of the XML. An array of length 0 is written as an empty
        ''' element instead, so the service receives the two cases differently.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public lOTPositions() As ETPosition
        
        ''' <summary>
        ''' Sent alongside lOTPositions. The response body carries its own lAbandonedPositions,
        ''' which after deserialization is a different array object from the one sent here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public lAbandonedPositions() As ETPosition
        
        ''' <summary>
        ''' Request bodies also carry sError at the last Order. If it is left Nothing, it does not
        ''' appear in the request at all.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns all eight members in Order sequence. Arrays are reference types and are stored
        ''' as given, not copied, so changing the caller's array after construction changes what is
        ''' serialized.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal lOTPositions() As ETPosition, ByVal lAbandonedPositions() As ETPosition, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.lOTPositions = lOTPositions
            Me.lAbandonedPositions = lAbandonedPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Incoming message for EliteTraderVerifyOpenPositions. Deserialization fills Body from the
    ''' element named EliteTraderVerifyOpenPositionsResponse.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class EliteTraderVerifyOpenPositionsResponse
        
        ''' <summary>
        ''' The element name must match the service's reply element. If it does not match, the reply
        ''' element is not bound to Body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderVerifyOpenPositionsResponse", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As EliteTraderVerifyOpenPositionsResponseBody
        
        ''' <summary>
        ''' Needed when a response object is created empty; Body is Nothing until it is assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As EliteTraderVerifyOpenPositionsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Result of EliteTraderVerifyOpenPositions. If the service omits lAbandonedPositions or
    ''' sError, those fields stay Nothing after deserialization. Readers should test for Nothing
    ''' before iterating the array or showing the text.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class EliteTraderVerifyOpenPositionsResponseBody
        
        ''' <summary>
        ''' Always written by a serializer using this contract. If the element is absent on reading,
        ''' the field keeps its default value of False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderVerifyOpenPositionsResult As Boolean
        
        ''' <summary>
        ''' Position list returned by the service. Nothing and a zero-length array arrive as
        ''' different XML, so both cases can occur here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lAbandonedPositions() As ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fills the reply fields in Order sequence. The array is kept by reference, as in the
        ''' request constructors.
        ''' </summary>
        Public Sub New(ByVal EliteTraderVerifyOpenPositionsResult As Boolean, ByVal lAbandonedPositions() As ETPosition, ByVal sError As String)
            MyBase.New
            Me.EliteTraderVerifyOpenPositionsResult = EliteTraderVerifyOpenPositionsResult
            Me.lAbandonedPositions = lAbandonedPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Same shape as the EliteTrader variant but bound to the VerifyOpenPositions element. The two
    ''' body types are separate classes, so one cannot be passed where the other is expected, even
    ''' though their fields match.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class VerifyOpenPositionsRequest
        
        ''' <summary>
        ''' Element name VerifyOpenPositions selects the operation. It differs from the EliteTrader
        ''' variant only in this name.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="VerifyOpenPositions", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As VerifyOpenPositionsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps a reference to the supplied body, so the caller's object and this message share
        ''' one instance.
        ''' </summary>
        Public Sub New(ByVal Body As VerifyOpenPositionsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Field for field identical to EliteTraderVerifyOpenPositionsRequestBody. Edits to one class
    ''' are not reflected in the other, so they have to be kept in step by hand.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class VerifyOpenPositionsRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Value-type member that is always serialized. A body built with the parameterless
        ''' constructor sends 0 here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sBroker As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sAccountName As String
        
        ''' <summary>
        ''' lOTPositions and lAbandonedPositions sit at Orders 5 and 6, in that order. Omitted
        ''' arrays leave a gap in the sequence but do not shift the other members.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public lOTPositions() As ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public lAbandonedPositions() As ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Same eight-argument order as the EliteTrader body, so call sites can switch between the
        ''' two types without reordering arguments.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal lOTPositions() As ETPosition, ByVal lAbandonedPositions() As ETPosition, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.lOTPositions = lOTPositions
            Me.lAbandonedPositions = lAbandonedPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for VerifyOpenPositions. Its single unwrapped body element is named
    ''' VerifyOpenPositionsResponse.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class VerifyOpenPositionsResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="VerifyOpenPositionsResponse", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As VerifyOpenPositionsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Wraps an existing reply body by reference; no fields are copied.
        ''' </summary>
        Public Sub New(ByVal Body As VerifyOpenPositionsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply for VerifyOpenPositions: a Boolean flag, a returned abandoned-position array and error
    ''' text, at Orders 0 to 2.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class VerifyOpenPositionsResponseBody
        
        ''' <summary>
        ''' Written even when False, so a reply that parses always yields an explicit value for this
        ''' flag.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public VerifyOpenPositionsResult As Boolean
        
        ''' <summary>
        ''' Stays Nothing when the service sends no element, so check for Nothing before taking its
        ''' Length.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lAbandonedPositions() As ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies the three arguments into the fields. The array keeps the caller's reference.
        ''' </summary>
        Public Sub New(ByVal VerifyOpenPositionsResult As Boolean, ByVal lAbandonedPositions() As ETPosition, ByVal sError As String)
            MyBase.New
            Me.VerifyOpenPositionsResult = VerifyOpenPositionsResult
            Me.lAbandonedPositions = lAbandonedPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for LostOpenPositions. It has the same unwrapped layout as the verify
    ''' requests.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class LostOpenPositionsRequest
        
        ''' <summary>
        ''' LostOpenPositions is the operation element name written into the SOAP body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="LostOpenPositions", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As LostOpenPositionsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the body reference as given; a Nothing body is accepted without complaint.
        ''' </summary>
        Public Sub New(ByVal Body As LostOpenPositionsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Differs from the verify bodies at Order 6: lLostPositions replaces lAbandonedPositions, so
    ''' the element name at that position changes. The other seven members match the verify bodies
    ''' in name, type and Order.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class LostOpenPositionsRequestBody
        
        ''' <summary>
        ''' Omitted from the XML when Nothing, like the other string members of this body.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Always sent, including when its value is 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sBroker As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sAccountName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public lOTPositions() As ETPosition
        
        ''' <summary>
        ''' Position array at Order 6. If Nothing, it is omitted; if empty, it is sent as an empty
        ''' element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public lLostPositions() As ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The seventh argument fills lLostPositions. Arrays are kept by reference.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal lOTPositions() As ETPosition, ByVal lLostPositions() As ETPosition, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.lOTPositions = lOTPositions
            Me.lLostPositions = lLostPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for LostOpenPositions, carrying a single unwrapped LostOpenPositionsResponse
    ''' element.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class LostOpenPositionsResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="LostOpenPositionsResponse", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As LostOpenPositionsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Body is stored as given; nothing is validated.
        ''' </summary>
        Public Sub New(ByVal Body As LostOpenPositionsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply for LostOpenPositions. It returns lLostPositions at Order 1 in the same slot the
    ''' verify replies use for lAbandonedPositions.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class LostOpenPositionsResponseBody
        
        ''' <summary>
        ''' Always present in a reply serialized from this contract. It keeps False when the element
        ''' is missing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public LostOpenPositionsResult As Boolean
        
        ''' <summary>
        ''' Nothing after deserialization when the service sends no element, so test before
        ''' iterating.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lLostPositions() As ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns flag, array and error text. The array is not copied.
        ''' </summary>
        Public Sub New(ByVal LostOpenPositionsResult As Boolean, ByVal lLostPositions() As ETPosition, ByVal sError As String)
            MyBase.New
            Me.LostOpenPositionsResult = LostOpenPositionsResult
            Me.lLostPositions = lLostPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for EliteTraderStrategyTradeCountOfFundingStyle. Its body is one unwrapped
    ''' element of that name.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class EliteTraderStrategyTradeCountOfFundingStyleRequest
        
        ''' <summary>
        ''' The element name here selects the operation. The non-EliteTrader variant differs only in
        ''' this name and in its body type.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderStrategyTradeCountOfFundingStyle", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As EliteTraderStrategyTradeCountOfFundingStyleRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the supplied body by reference.
        ''' </summary>
        Public Sub New(ByVal Body As EliteTraderStrategyTradeCountOfFundingStyleRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Trade-count query parameters. nStrategyID, nFundingStyle and nTradeCount are value types and
    ''' are always written. A body built with the parameterless constructor therefore still sends 0
    ''' for each of the three, plus no strings at all.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class EliteTraderStrategyTradeCountOfFundingStyleRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' A Short, so values must lie between -32768 and 32767. With the default overflow
        ''' checking, a narrowing conversion such as CShort(40000) throws OverflowException before
        ''' anything is sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nFundingStyle As Short
        
        ''' <summary>
        ''' Present in the request as well as the reply. A caller that only wants the count still
        ''' sends a value here, 0 by default.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Omitted from the request when Nothing, since it is a string marked EmitDefaultValue
        ''' false.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the six members in Order sequence. nFundingStyle must already be a Short at the
        ''' call site.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal nFundingStyle As Short, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.nFundingStyle = nFundingStyle
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for EliteTraderStrategyTradeCountOfFundingStyle. Deserialization binds its
    ''' single body element to Body.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class EliteTraderStrategyTradeCountOfFundingStyleResponse
        
        ''' <summary>
        ''' Must match the reply element name exactly, or Body is not filled from the reply.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderStrategyTradeCountOfFundingStyleResponse", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As EliteTraderStrategyTradeCountOfFundingStyleResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As EliteTraderStrategyTradeCountOfFundingStyleResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply carrying a success flag, the trade count and error text.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class EliteTraderStrategyTradeCountOfFundingStyleResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderStrategyTradeCountOfFundingStyleResult As Boolean
        
        ''' <summary>
        ''' Always emitted, so a count of 0 arrives as an explicit 0 rather than a missing element.
        ''' It also stays 0 if the element is absent on reading.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Nothing when the service omits it, so check before displaying.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the flag, count and error text in one step, with no range checks.
        ''' </summary>
        Public Sub New(ByVal EliteTraderStrategyTradeCountOfFundingStyleResult As Boolean, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.EliteTraderStrategyTradeCountOfFundingStyleResult = EliteTraderStrategyTradeCountOfFundingStyleResult
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for StrategyTradeCountOfFundingStyle. It has the same layout as the
    ''' EliteTrader variant under a different element name.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class StrategyTradeCountOfFundingStyleRequest
        
        ''' <summary>
        ''' StrategyTradeCountOfFundingStyle is the element the service reads to pick the operation.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StrategyTradeCountOfFundingStyle", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As StrategyTradeCountOfFundingStyleRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the supplied body by reference.
        ''' </summary>
        Public Sub New(ByVal Body As StrategyTradeCountOfFundingStyleRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Same six members and Orders as EliteTraderStrategyTradeCountOfFundingStyleRequestBody.
    ''' Changes to one class do not carry over to the other.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class StrategyTradeCountOfFundingStyleRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Limited to the Short range. Out-of-range Integer values fail at conversion before
        ''' serialization.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nFundingStyle As Short
        
        ''' <summary>
        ''' Always sent, with 0 when the caller sets nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nTradeCount As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The argument order matches the Order numbers 0 to 5.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal nFundingStyle As Short, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.nFundingStyle = nFundingStyle
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for StrategyTradeCountOfFundingStyle.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class StrategyTradeCountOfFundingStyleResponse
        
        ''' <summary>
        ''' Binds the StrategyTradeCountOfFundingStyleResponse element to Body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StrategyTradeCountOfFundingStyleResponse", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As StrategyTradeCountOfFundingStyleResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As StrategyTradeCountOfFundingStyleResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply with a flag, a trade count and error text at Orders 0 to 2.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class StrategyTradeCountOfFundingStyleResponseBody
        
        ''' <summary>
        ''' Written even when False. Reads as False when the element is absent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public StrategyTradeCountOfFundingStyleResult As Boolean
        
        ''' <summary>
        ''' A value type, so a reply never leaves it Nothing. It reads as 0 when the element is
        ''' missing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nTradeCount As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the three reply values; no checks are made.
        ''' </summary>
        Public Sub New(ByVal StrategyTradeCountOfFundingStyleResult As Boolean, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.StrategyTradeCountOfFundingStyleResult = StrategyTradeCountOfFundingStyleResult
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for EliteTraderStrategyTradeCountNotOfFundingStyle. It is the counterpart
    ''' of the OfFundingStyle request with an identical body shape.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class EliteTraderStrategyTradeCountNotOfFundingStyleRequest
        
        ''' <summary>
        ''' Only this element name distinguishes the operation from the OfFundingStyle request on
        ''' the wire.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderStrategyTradeCountNotOfFundingStyle", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As EliteTraderStrategyTradeCountNotOfFundingStyleRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the body reference as given.
        ''' </summary>
        Public Sub New(ByVal Body As EliteTraderStrategyTradeCountNotOfFundingStyleRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Same members, types and Orders as the OfFundingStyle bodies. Only the class and the element
    ''' it is sent under differ.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class EliteTraderStrategyTradeCountNotOfFundingStyleRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' The nFundingStyle value is sent as a Short in the same slot, Order 3, as in the
        ''' OfFundingStyle call.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nFundingStyle As Short
        
        ''' <summary>
        ''' Sent even when 0, because it is a value type with no EmitDefaultValue setting.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nTradeCount As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments follow Order 0 to 5, matching the other trade-count request bodies.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal nFundingStyle As Short, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.nFundingStyle = nFundingStyle
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for EliteTraderStrategyTradeCountNotOfFundingStyle.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class EliteTraderStrategyTradeCountNotOfFundingStyleResponse
        
        ''' <summary>
        ''' The element name must equal the service's reply element, or Body is not filled.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderStrategyTradeCountNotOfFundingStyleResponse", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As EliteTraderStrategyTradeCountNotOfFundingStyleResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As EliteTraderStrategyTradeCountNotOfFundingStyleResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply with the flag, the returned nTradeCount and sError.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class EliteTraderStrategyTradeCountNotOfFundingStyleResponseBody
        
        ''' <summary>
        ''' Always serialized. Keeps False when the element is missing on reading.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderStrategyTradeCountNotOfFundingStyleResult As Boolean
        
        ''' <summary>
        ''' Arrives as an explicit number even when 0; it cannot be Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nTradeCount As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the three reply fields; nothing is validated.
        ''' </summary>
        Public Sub New(ByVal EliteTraderStrategyTradeCountNotOfFundingStyleResult As Boolean, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.EliteTraderStrategyTradeCountNotOfFundingStyleResult = EliteTraderStrategyTradeCountNotOfFundingStyleResult
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for StrategyTradeCountNotOfFundingStyle, following the same unwrapped
    ''' pattern as the other requests.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class StrategyTradeCountNotOfFundingStyleRequest
        
        ''' <summary>
        ''' StrategyTradeCountNotOfFundingStyle is the operation element written into the SOAP body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StrategyTradeCountNotOfFundingStyle", [Namespace]:="http://dravono.com/", Order:=0)>  _
        Public Body As StrategyTradeCountNotOfFundingStyleRequestBody
        
        ''' <summary>
        ''' Leaves Body Nothing until the caller assigns it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps a reference to the given body; the caller's object and this message share one
        ''' instance.
        ''' </summary>
        Public Sub New(ByVal Body As StrategyTradeCountNotOfFundingStyleRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
End Namespace
