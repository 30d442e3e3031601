' Describes, as .NET message and data contracts, the SOAP messages for listing strategies, looking
' them up by ID, renaming one and saving account figures. Each request or response wrapper marked
' as a message contract with IsWrapped set to false holds a single Body member. WCF writes that
' body directly under the SOAP Body element, using the element name given on the member. Each Body
' class is a data contract whose DataMember Order values fix the XML element order. String and
' array members with EmitDefaultValue set to false are left out when Nothing, while Boolean,
' Integer and Double members are always written.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Xml.Serialization


Namespace ETWebService
    
    ''' <summary>
    ''' Response payload for the EliteTraderGetStrategies operation: a success flag, the strategy
    ''' names found and an error text. Its members and their order match GetStrategiesResponseBody,
    ''' so the same reading code can handle either response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class EliteTraderGetStrategiesResponseBody
        
        ''' <summary>
        ''' Has no EmitDefaultValue=false, so False is still written as an element. When a reply
        ''' omits it, the field stays False, which looks the same as a reported failure.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderGetStrategiesResult As Boolean
        
        ''' <summary>
        ''' Omitted from the XML when Nothing. After reading, Nothing can mean the element was
        ''' absent, so check for Nothing before taking Length or looping.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lStrategies() As Global.VTBrokerageEngine100.ETWebService.CStrategyName
        
        ''' <summary>
        ''' Error text paired with the result flag. It is written only when not Nothing, so a
        ''' message holding just a True result has no sError element at all.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        ''' <summary>
        ''' Leaves the result False and both references Nothing; a deserializer or caller fills the
        ''' fields afterwards.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the array reference as given rather than a copy, so later changes the caller
        ''' makes to that array show up in this object and in anything serialized from it.
        ''' </summary>
        Public Sub New(ByVal EliteTraderGetStrategiesResult As Boolean, ByVal lStrategies() As Global.VTBrokerageEngine100.ETWebService.CStrategyName, ByVal sError As String)
            MyBase.New
            Me.EliteTraderGetStrategiesResult = EliteTraderGetStrategiesResult
            Me.lStrategies = lStrategies
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Message wrapper for the GetStrategies call. Because IsWrapped is false, no extra wrapper
    ''' element is added, and the single Body member becomes the whole SOAP body content.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetStrategiesRequest
        
        ''' <summary>
        ''' The Name here, not the class or field name, sets the XML element the service matches on.
        ''' Renaming the field is harmless, but changing Name or the namespace breaks the match with
        ''' the service.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="GetStrategies", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.GetStrategiesRequestBody
        
        ''' <summary>
        ''' Body stays Nothing until it is assigned; serializing the wrapper in that state sends no
        ''' GetStrategies element.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the given body by reference; changes made to it before the message is sent are
        ''' included in what is written.
        ''' </summary>
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.GetStrategiesRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Parameters of GetStrategies in element order 0 to 3. It carries the sNirvanaID and
    ''' sNirvanaPW pair, plus lStrategies and sError members, which have the same names as the
    ''' response fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class GetStrategiesRequestBody
        
        ''' <summary>
        ''' Order 0 and 1 place these two strings first. If either is Nothing its element is dropped
        ''' instead of being sent empty.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Sent only when not Nothing. A request built with the four-argument constructor and
        ''' Nothing here carries just the ID pair, plus sError if it is set.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public lStrategies() As Global.VTBrokerageEngine100.ETWebService.CStrategyName
        
        ''' <summary>
        ''' Outgoing copy of the error member. With Nothing it adds no element, so a typical request
        ''' serializes only orders 0 and 1.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns all four members in the same order as their DataMember Order values; arrays and
        ''' strings are kept by reference.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal lStrategies() As Global.VTBrokerageEngine100.ETWebService.CStrategyName, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.lStrategies = lStrategies
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for GetStrategies, with the same three members and order as
    ''' EliteTraderGetStrategiesResponseBody: the flag at 0, the names at 1 and the error at 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class GetStrategiesResponseBody
        
        ''' <summary>
        ''' Always written, even when False. If the reply has no such element, this stays False
        ''' after reading, so callers cannot tell an absent flag from a failure.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public GetStrategiesResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lStrategies() As Global.VTBrokerageEngine100.ETWebService.CStrategyName
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetStrategiesResult As Boolean, ByVal lStrategies() As Global.VTBrokerageEngine100.ETWebService.CStrategyName, ByVal sError As String)
            MyBase.New
            Me.GetStrategiesResult = GetStrategiesResult
            Me.lStrategies = lStrategies
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Message wrapper for GetStrategiesByStrategyID. It follows the same unwrapped pattern as
    ''' GetStrategiesRequest, with one body member that becomes the request element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetStrategiesByStrategyIDRequest
        
        ''' <summary>
        ''' The element name is GetStrategiesByStrategyID, matching the operation; the paired
        ''' response uses the same name with a Response suffix.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="GetStrategiesByStrategyID", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.GetStrategiesByStrategyIDRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.GetStrategiesByStrategyIDRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Lookup request: sNirvanaID and sNirvanaPW, the IDs to fetch, then lStrategies and sError,
    ''' which also appear in the reply. It has five members ordered 0 to 4.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class GetStrategiesByStrategyIDRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' The ID list uses the ArrayOfInt type instead of a plain Integer array, so it is written
        ''' as that type's own element structure. When it is Nothing, the element is omitted and no
        ''' IDs are sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public lStrategyID As Global.VTBrokerageEngine100.ETWebService.ArrayOfInt
        
        ''' <summary>
        ''' Holds full ETStrategy records, unlike GetStrategiesRequestBody, which uses CStrategyName
        ''' entries. Omitted when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public lStrategies() As Global.VTBrokerageEngine100.ETWebService.ETStrategy
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Takes the ID list and strategy array by reference; replacing or changing either before
        ''' the send changes what goes out.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal lStrategyID As Global.VTBrokerageEngine100.ETWebService.ArrayOfInt, ByVal lStrategies() As Global.VTBrokerageEngine100.ETWebService.ETStrategy, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.lStrategyID = lStrategyID
            Me.lStrategies = lStrategies
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for GetStrategiesByStrategyID. Its Body is read from the element named
    ''' GetStrategiesByStrategyIDResponse directly under the SOAP body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetStrategiesByStrategyIDResponse
        
        ''' <summary>
        ''' If the reply element name or namespace differs from this attribute, the body is not
        ''' matched and Body stays Nothing, so check it before reading fields.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="GetStrategiesByStrategyIDResponse", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.GetStrategiesByStrategyIDResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.GetStrategiesByStrategyIDResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply payload for the ID lookup: the flag at order 0, the matching ETStrategy records at 1
    ''' and the error text at 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class GetStrategiesByStrategyIDResponseBody
        
        ''' <summary>
        ''' Written even when False. Read it together with lStrategies, because that array can be
        ''' Nothing whether or not this flag is True.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public GetStrategiesByStrategyIDResult As Boolean
        
        ''' <summary>
        ''' Nothing when the reply has no strategy element; otherwise one ETStrategy per entry
        ''' received, in the order the XML lists them.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lStrategies() As Global.VTBrokerageEngine100.ETWebService.ETStrategy
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetStrategiesByStrategyIDResult As Boolean, ByVal lStrategies() As Global.VTBrokerageEngine100.ETWebService.ETStrategy, ByVal sError As String)
            MyBase.New
            Me.GetStrategiesByStrategyIDResult = GetStrategiesByStrategyIDResult
            Me.lStrategies = lStrategies
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Message wrapper for EliteTraderRenameStrategy. Its Body is written as the
    ''' EliteTraderRenameStrategy element with no further wrapper.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderRenameStrategyRequest
        
        ''' <summary>
        ''' The element name here is the only thing that separates this message from
        ''' RenameStrategyRequest, whose body has the same members.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="EliteTraderRenameStrategy", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.EliteTraderRenameStrategyRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.EliteTraderRenameStrategyRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Rename arguments in order 0 to 4: the ID pair, the numeric strategy ID, the new name and an
    ''' error string. RenameStrategyRequestBody has the same layout.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class EliteTraderRenameStrategyRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' An Integer with EmitDefaultValue left on, so it is always written. A body left with its
        ''' default value sends 0, and a value of 7 is written as 7.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' New name for the strategy. If it is Nothing the element is omitted, and the request
        ''' reaches the service with only the ID pair and nStrategyID.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sNewStrategyName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sNewStrategyName As String, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sNewStrategyName = sNewStrategyName
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to EliteTraderRenameStrategy, with the same shape as RenameStrategyResponseBody: a
    ''' flag at order 0 and an optional error at order 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class EliteTraderRenameStrategyResponseBody
        
        ''' <summary>
        ''' Always serialized; False is the default, so if the element is absent on reading the
        ''' rename reads as not done.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderRenameStrategyResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal EliteTraderRenameStrategyResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.EliteTraderRenameStrategyResult = EliteTraderRenameStrategyResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Message wrapper for RenameStrategy, carrying a RenameStrategyRequestBody under the
    ''' RenameStrategy element name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class RenameStrategyRequest
        
        ''' <summary>
        ''' Changing this Name would make the message ask for a different operation element; the
        ''' body layout itself does not depend on it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="RenameStrategy", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.RenameStrategyRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.RenameStrategyRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same five members in the same order as EliteTraderRenameStrategyRequestBody. A
    ''' change to the order or types here does not carry over to that class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class RenameStrategyRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Always sent, so a body where only the name strings were set still sends strategy ID 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sNewStrategyName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sNewStrategyName As String, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sNewStrategyName = sNewStrategyName
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for RenameStrategy; its Body is filled from the RenameStrategyResponse
    ''' element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class RenameStrategyResponse
        
        ''' <summary>
        ''' Stays Nothing when the reply element does not match this name and namespace, so check it
        ''' before reading the result.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="RenameStrategyResponse", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.RenameStrategyResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.RenameStrategyResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Rename reply body: a Boolean result and an error text written only when not Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class RenameStrategyResponseBody
        
        ''' <summary>
        ''' Written as false or true even when False. A reply missing this element is read as False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public RenameStrategyResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal RenameStrategyResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.RenameStrategyResult = RenameStrategyResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Message wrapper for EliteTraderSaveAccount. The account snapshot body becomes the
    ''' EliteTraderSaveAccount element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderSaveAccountRequest
        
        ''' <summary>
        ''' The body type sets the field layout; this Name sets only the outer element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="EliteTraderSaveAccount", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.EliteTraderSaveAccountRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.EliteTraderSaveAccountRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Account snapshot sent for saving: four strings at orders 0 to 3, six Doubles at 4 to 9 and
    ''' an error string at 10. SaveAccountRequestBody has the same layout.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class EliteTraderSaveAccountRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sBroker As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sAccountName As String
        
        ''' <summary>
        ''' The six Double members from here to order 9 have no EmitDefaultValue=false, so each is
        ''' always written. A snapshot with nMargin at 0.0 still sends a margin element with the
        ''' value 0, which keeps a real zero distinct from a missing value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nCurrentCash As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public nCurrentBuyingPower As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public nCurrentEquity As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public nMargin As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=8)>  _
        Public nLongPositionsValue As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public nShortPositionsValue As Double
        
        ''' <summary>
        ''' The last element (order 10), sent only when it is not Nothing; the account strings at 0
        ''' to 3 drop out the same way when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=10)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameter order matches the DataMember order. Because six parameters are Doubles in
        ''' a row, passing them in the wrong position compiles cleanly and sends, for example,
        ''' equity as cash.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal sBroker As String, ByVal sAccountName As String, ByVal nCurrentCash As Double, ByVal nCurrentBuyingPower As Double, ByVal nCurrentEquity As Double, ByVal nMargin As Double, ByVal nLongPositionsValue As Double, ByVal nShortPositionsValue As Double, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.nCurrentCash = nCurrentCash
            Me.nCurrentBuyingPower = nCurrentBuyingPower
            Me.nCurrentEquity = nCurrentEquity
            Me.nMargin = nMargin
            Me.nLongPositionsValue = nLongPositionsValue
            Me.nShortPositionsValue = nShortPositionsValue
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for EliteTraderSaveAccount: a Boolean outcome that is always present and an
    ''' optional error string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class EliteTraderSaveAccountResponseBody
        
        ''' <summary>
        ''' Default False. It is written even when False, and it stays False if the reply lacks the
        ''' element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderSaveAccountResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal EliteTraderSaveAccountResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.EliteTraderSaveAccountResult = EliteTraderSaveAccountResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Same eleven members, types and order as EliteTraderSaveAccountRequestBody; the two classes
    ''' are separate, so an edit to one does not change the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class SaveAccountRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sBroker As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sAccountName As String
        
        ''' <summary>
        ''' Cash, buying power, equity, margin and the long and short position values follow at
        ''' orders 4 to 9. Each one is always written, zeros included.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nCurrentCash As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public nCurrentBuyingPower As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public nCurrentEquity As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public nMargin As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=8)>  _
        Public nLongPositionsValue As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public nShortPositionsValue As Double
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=10)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal sBroker As String, ByVal sAccountName As String, ByVal nCurrentCash As Double, ByVal nCurrentBuyingPower As Double, ByVal nCurrentEquity As Double, ByVal nMargin As Double, ByVal nLongPositionsValue As Double, ByVal nShortPositionsValue As Double, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.nCurrentCash = nCurrentCash
            Me.nCurrentBuyingPower = nCurrentBuyingPower
            Me.nCurrentEquity = nCurrentEquity
            Me.nMargin = nMargin
            Me.nLongPositionsValue = nLongPositionsValue
            Me.nShortPositionsValue = nShortPositionsValue
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for SaveAccount. It reads the SaveAccountResponse element directly under the
    ''' SOAP body into Body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SaveAccountResponse
        
        ''' <summary>
        ''' A mismatch in this name or namespace leaves Body as Nothing instead of raising an error
        ''' at this level.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="SaveAccountResponse", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.SaveAccountResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.SaveAccountResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' SaveAccount reply: the result flag at order 0 and the error text at order 1, the same pair
    ''' EliteTraderSaveAccountResponseBody uses.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://dravono.com/")>  _
    Public Class SaveAccountResponseBody
        
        ''' <summary>
        ''' Always emitted. False is both the default and the failure value, so an absent element
        ''' and a reported failure look the same here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public SaveAccountResult As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SaveAccountResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.SaveAccountResult = SaveAccountResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Message wrapper for EliteTraderSavePosition, following the same single-body, unwrapped
    ''' pattern as the other request wrappers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderSavePositionRequest
        
        ''' <summary>
        ''' The body is written as the EliteTraderSavePosition element; its member layout comes from
        ''' EliteTraderSavePositionRequestBody.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="EliteTraderSavePosition", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.EliteTraderSavePositionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the passed body by reference; nothing is checked, so passing Nothing leaves the
        ''' wrapper with no body to send.
        ''' </summary>
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.EliteTraderSavePositionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
End Namespace
