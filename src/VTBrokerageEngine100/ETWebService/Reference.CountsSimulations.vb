' Defines the request and response shapes for a group of System.ServiceModel operations that count
' a strategy's trades, upload or delete simulation records, and fetch subscribed orders for an
' as-of date. Each operation pairs a message-contract class with a data-contract body class. The
' message-contract class has a single Body field, which is written unwrapped as the SOAP body
' element. The body class's members become that element's children, in ascending DataMember Order.
' A call fills a request body, places it in its request message, and reads the result flag, sError
' and any count or order array from the matching response body. The classes share no state and
' hold only public fields that the serializer reads and writes, so element names, namespaces and
' Order values must stay as they are for messages to match.
Option Strict Off
Option Explicit On

Namespace ETWebService
    
    ''' <summary>
    ''' Request body for the trade count that takes a funding style. The DataContract namespace
    ''' applies to every member element. When reading, DataContractSerializer ignores elements in a
    ''' different namespace, which leaves those fields at their defaults. DebuggerStepThrough makes
    ''' the debugger step over these constructors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class StrategyTradeCountNotOfFundingStyleRequestBody
        
        ''' <summary>
        ''' EmitDefaultValue:=false means a Nothing value writes no element at all rather than a nil
        ''' element. The same holds for every string and array member below that carries this
        ''' setting.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        ''' <summary>
        ''' Every request body here begins with the same pair of strings, at Orders 0 and 1, ahead
        ''' of the operation-specific members.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Value-type members lack EmitDefaultValue:=false, so they are always written. A strategy
        ''' id of 0 still goes out as an element holding 0 rather than being left out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Short covers -32768 to 32767. Option Strict Off lets an Integer be assigned here without
        ''' an explicit conversion. A value such as 40000 still raises OverflowException at run time
        ''' under default overflow checking.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nFundingStyle As Short
        
        ''' <summary>
        ''' The request carries a count field of its own, and the response body has a separate
        ''' nTradeCount. A value set here goes out as written, or 0 if never set. A count sent back
        ''' can only be read from the response object.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Usually left Nothing, in which case no element is written. Any error text sent back
        ''' arrives in the response body's own sError.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sError As String
        
        ''' <summary>
        ''' Leaves strings Nothing and numbers 0, for callers that set fields one at a time.
        ''' DataContractSerializer does not run constructors when it reads objects, so code placed
        ''' here would not apply to received bodies.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameters follow the DataMember Orders 0 to 5, so positional calls line up with the
        ''' wire order. It copies arguments with no checks: a Nothing string passes straight through
        ''' and is then omitted on send.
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
    ''' Response body for the funding-style count: a result flag at Order 0, then the count, then
    ''' the error text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class StrategyTradeCountNotOfFundingStyleResponseBody
        
        ''' <summary>
        ''' Always written, so False is sent explicitly. On read, IsRequired is not set, so a
        ''' missing element is not an error and the field just stays False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public StrategyTradeCountNotOfFundingStyleResult As Boolean
        
        ''' <summary>
        ''' A 0 here is ambiguous on its own, because it is also what remains when the element is
        ''' absent. The result flag and sError give the context.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Nothing whenever the reply carried no sError element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments map to Orders 0, 1 and 2 in that sequence.
        ''' </summary>
        Public Sub New(ByVal StrategyTradeCountNotOfFundingStyleResult As Boolean, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.StrategyTradeCountNotOfFundingStyleResult = StrategyTradeCountNotOfFundingStyleResult
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' IsWrapped:=false means no extra wrapper element is added around the body parts. The Body
    ''' member, named by its MessageBodyMember Name, is itself the element in the SOAP body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class StrategyTradeCountNotOfFundingStyleResponse
        
        ''' <summary>
        ''' With one body member at Order 0, the response body holds exactly this element. Renaming
        ''' it or changing its namespace stops the response from binding to this field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StrategyTradeCountNotOfFundingStyleResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.StrategyTradeCountNotOfFundingStyleResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the body by reference, so later changes to that body object show through this
        ''' message.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.StrategyTradeCountNotOfFundingStyleResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same members and Orders as StrategyTotalTradeCountRequestBody. The two differ on the
    ''' wire only by the element name given in their request messages.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class EliteTraderStrategyTotalTradeCountRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Identifies which strategy's trades are counted, always written even when 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Sent outward like the other request members, mirrored by nTradeCount in
        ''' EliteTraderStrategyTotalTradeCountResponseBody.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nTradeCount As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Positional order matches Orders 0 to 4. Skipping sError by passing Nothing keeps it off
        ''' the wire.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped request whose body element is named EliteTraderStrategyTotalTradeCount. Because
    ''' nothing wraps it, that element is also the operation element the service matches on.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderStrategyTotalTradeCountRequest
        
        ''' <summary>
        ''' The Name here, not the class name, decides the body element, so renaming the class alone
        ''' leaves the wire format unchanged.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderStrategyTotalTradeCount", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.EliteTraderStrategyTotalTradeCountRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.EliteTraderStrategyTotalTradeCountRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply for the EliteTrader total count, with the same three members and Orders as
    ''' StrategyTotalTradeCountResponseBody.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class EliteTraderStrategyTotalTradeCountResponseBody
        
        ''' <summary>
        ''' Written even when False. A read with no such element also yields False, so sError helps
        ''' tell a failure from a missing flag.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderStrategyTotalTradeCountResult As Boolean
        
        ''' <summary>
        ''' Integer count, so it reads back as 0 if the element is absent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nTradeCount As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal EliteTraderStrategyTotalTradeCountResult As Boolean, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.EliteTraderStrategyTotalTradeCountResult = EliteTraderStrategyTotalTradeCountResult
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' The response element name ends in Response, which pairs it with the
    ''' EliteTraderStrategyTotalTradeCount request element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderStrategyTotalTradeCountResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderStrategyTotalTradeCountResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.EliteTraderStrategyTotalTradeCountResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.EliteTraderStrategyTotalTradeCountResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for the plain total count. VB does not need its body class declared first,
    ''' so it may precede StrategyTotalTradeCountRequestBody.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class StrategyTotalTradeCountRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StrategyTotalTradeCount", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.StrategyTotalTradeCountRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.StrategyTotalTradeCountRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Members match EliteTraderStrategyTotalTradeCountRequestBody one for one: credentials,
    ''' strategy id, count and error text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class StrategyTotalTradeCountRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Like the other request counts, this travels outward, and the reply's count sits in
        ''' StrategyTotalTradeCountResponseBody.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nTradeCount As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns each argument unchanged. A negative or zero nStrategyID is accepted here,
        ''' because no range is checked.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped response whose single element, StrategyTotalTradeCountResponse, holds the reply
    ''' body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class StrategyTotalTradeCountResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StrategyTotalTradeCountResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.StrategyTotalTradeCountResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.StrategyTotalTradeCountResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for the plain total count: flag, count, then optional error text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class StrategyTotalTradeCountResponseBody
        
        ''' <summary>
        ''' Element name comes from the field name, so renaming this field changes the wire element
        ''' and breaks binding.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public StrategyTotalTradeCountResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nTradeCount As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal StrategyTotalTradeCountResult As Boolean, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.StrategyTotalTradeCountResult = StrategyTotalTradeCountResult
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Upload request, the only message in this group that carries both order and position arrays.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class UploadSimulationRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UploadSimulation", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.UploadSimulationRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.UploadSimulationRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Adds broker and account strings and two arrays after the usual credentials and strategy id.
    ''' Order 7 places sError last.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class UploadSimulationRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Omitted when Nothing. An empty string is not Nothing, so it is written as an empty
        ''' element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sBroker As String
        
        ''' <summary>
        ''' Same omission rule as sBroker: Nothing drops the element, while an empty string still
        ''' sends one.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sAccountName As String
        
        ''' <summary>
        ''' Serialized as a sequence of ETOrder elements. Nothing omits the whole element, whereas a
        ''' zero-length array writes an empty one, so no array and no orders look different on the
        ''' wire.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public lOrders() As ETWebService.ETOrder
        
        ''' <summary>
        ''' Written after lOrders because its Order is 6. The same Nothing-versus-empty distinction
        ''' applies.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public lPositions() As ETWebService.ETPosition
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arrays are stored by reference, not copied. Changing elements of the caller's array
        ''' before the message is sent changes what gets serialized.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal lOrders() As ETWebService.ETOrder, ByVal lPositions() As ETWebService.ETPosition, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.lOrders = lOrders
            Me.lPositions = lPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped upload response whose Body element is named UploadSimulationResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class UploadSimulationResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UploadSimulationResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.UploadSimulationResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.UploadSimulationResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Only a flag and error text come back. Nothing about individual uploaded orders or positions
    ''' is returned in this body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class UploadSimulationResponseBody
        
        ''' <summary>
        ''' Always present on send. On read it defaults to False when the element is missing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public UploadSimulationResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal UploadSimulationResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.UploadSimulationResult = UploadSimulationResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Delete request for the EliteTrader variant. Its body element name is the only thing that
    ''' separates it from DeleteSimulationRecordsRequest.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderDeleteSimulationRecordsRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderDeleteSimulationRecords", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.EliteTraderDeleteSimulationRecordsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.EliteTraderDeleteSimulationRecordsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Names the target only by credentials and nStrategyID. No broker, account or date narrows
    ''' which records are addressed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class EliteTraderDeleteSimulationRecordsRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Always written, so an unset value goes out as 0 rather than being left out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message whose element, EliteTraderDeleteSimulationRecordsResponse, wraps the flag
    ''' and error text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderDeleteSimulationRecordsResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderDeleteSimulationRecordsResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.EliteTraderDeleteSimulationRecordsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.EliteTraderDeleteSimulationRecordsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Two-member reply: a Boolean at Order 0 and optional error text at Order 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class EliteTraderDeleteSimulationRecordsResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderDeleteSimulationRecordsResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal EliteTraderDeleteSimulationRecordsResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.EliteTraderDeleteSimulationRecordsResult = EliteTraderDeleteSimulationRecordsResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Delete request for the non-EliteTrader variant, with a body element named
    ''' DeleteSimulationRecords.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class DeleteSimulationRecordsRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteSimulationRecords", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.DeleteSimulationRecordsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.DeleteSimulationRecordsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Identical in members and Orders to EliteTraderDeleteSimulationRecordsRequestBody, though the
    ''' two types cannot be swapped for each other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class DeleteSimulationRecordsRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments follow Orders 0 to 3. The strategy id is passed by value, so it is fixed at
        ''' construction unless the field is set again.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped reply carrying DeleteSimulationRecordsResponseBody under the element
    ''' DeleteSimulationRecordsResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class DeleteSimulationRecordsResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteSimulationRecordsResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.DeleteSimulationRecordsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.DeleteSimulationRecordsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for the plain delete: result flag first, error text second.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class DeleteSimulationRecordsResponseBody
        
        ''' <summary>
        ''' Because the flag is never omitted, a False on the wire is an explicit value, not a
        ''' missing one.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public DeleteSimulationRecordsResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal DeleteSimulationRecordsResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.DeleteSimulationRecordsResult = DeleteSimulationRecordsResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for open-position orders. It selects by an as-of date rather than by a strategy id.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SubscribedOpenPositionOrdersRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SubscribedOpenPositionOrders", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.SubscribedOpenPositionOrdersRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.SubscribedOpenPositionOrdersRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries a Date and an order array in place of the strategy and count members used by the
    ''' counting bodies.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SubscribedOpenPositionOrdersRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Always written. Left unset it holds Date.MinValue, which is sent as that value rather
        ''' than omitted. The serializer marks Utc values with Z, adds an offset for Local values,
        ''' and adds neither for Unspecified values.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public dAsOfDate As Date
        
        ''' <summary>
        ''' The request can carry its own order array, separate from the lOrders field in
        ''' SubscribedOpenPositionOrdersResponseBody.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public lOrders() As ETWebService.ETOrder
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the array reference as given. Passing Nothing leaves lOrders off the request.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal dAsOfDate As Date, ByVal lOrders() As ETWebService.ETOrder, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.dAsOfDate = dAsOfDate
            Me.lOrders = lOrders
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped response whose body element is SubscribedOpenPositionOrdersResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SubscribedOpenPositionOrdersResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SubscribedOpenPositionOrdersResponse", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.SubscribedOpenPositionOrdersResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.SubscribedOpenPositionOrdersResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body that adds an order array between the result flag and sError.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SubscribedOpenPositionOrdersResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public SubscribedOpenPositionOrdersResult As Boolean
        
        ''' <summary>
        ''' Nothing when the reply had no lOrders element. Callers that loop over it need to handle
        ''' Nothing as well as a zero-length array.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lOrders() As ETWebService.ETOrder
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments map to Orders 0 to 2. The array argument is kept by reference.
        ''' </summary>
        Public Sub New(ByVal SubscribedOpenPositionOrdersResult As Boolean, ByVal lOrders() As ETWebService.ETOrder, ByVal sError As String)
            MyBase.New
            Me.SubscribedOpenPositionOrdersResult = SubscribedOpenPositionOrdersResult
            Me.lOrders = lOrders
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for subscribed orders in general, with a body element named
    ''' SubscribedOrders.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SubscribedOrdersRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SubscribedOrders", Namespace:="http://dravono.com/", Order:=0)>  _
        Public Body As ETWebService.SubscribedOrdersRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As ETWebService.SubscribedOrdersRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Same members and Orders as SubscribedOpenPositionOrdersRequestBody. Only the enclosing
    ''' element name in SubscribedOrdersRequest differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://dravono.com/")>  _
    Public Class SubscribedOrdersRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Written on every send, including the default Date.MinValue. Its DateTime Kind decides
        ''' whether a zone marker appears in the XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public dAsOfDate As Date
        
        ''' <summary>
        ''' Optional order array, dropped from the message when Nothing and written as an empty
        ''' element when zero-length.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public lOrders() As ETWebService.ETOrder
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies the five arguments into the fields in wire order, with no validation of the date
        ''' or the array contents.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal dAsOfDate As Date, ByVal lOrders() As ETWebService.ETOrder, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.dAsOfDate = dAsOfDate
            Me.lOrders = lOrders
            Me.sError = sError
        End Sub
    End Class
    
End Namespace
