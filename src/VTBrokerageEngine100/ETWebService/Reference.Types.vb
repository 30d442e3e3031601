Option Strict Off
Option Explicit On


Namespace ETWebService
    
    ''' <summary>
    ''' A list of integers that the data-contract serializer writes as a collection named
    ''' ArrayOfInt, with each item as an "int" element. Because it is a List(Of Integer), every list
    ''' operation works on it, and changing the contract name or the item name changes what the
    ''' service receives.
    ''' </summary>
    <System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ArrayOfInt", [Namespace]:="http://dravono.com/", ItemName:="int"),  _
     System.SerializableAttribute()>  _
    Public Class ArrayOfInt
        Inherits System.Collections.Generic.List(Of Integer)
    End Class
    
    ''' <summary>
    ''' The string counterpart of ArrayOfInt: each entry goes on the wire as a "string" element
    ''' inside an ArrayOfString collection.
    ''' </summary>
    <System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ArrayOfString", [Namespace]:="http://dravono.com/", ItemName:="string"),  _
     System.SerializableAttribute()>  _
    Public Class ArrayOfString
        Inherits System.Collections.Generic.List(Of String)
    End Class
    
    ''' <summary>
    ''' A strategy of the user's, or one the user subscribes to: its ID and name.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="CStrategyName", [Namespace]:="http://dravono.com/"),  _
     System.SerializableAttribute()>  _
    Public Class CStrategyName
        
        ''' <summary>
        ''' A DataMember with no Name serializes each property under its own name, so renaming
        ''' StrategyID or StrategyName changes the element the service reads and writes.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StrategyID() As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StrategyName() As String
    End Class
    
    ''' <summary>
    ''' A strategy as GetStrategiesByStrategyID returns it: its ID, name and owner.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="ETStrategy", [Namespace]:="http://dravono.com/"),  _
     System.SerializableAttribute()>  _
    Public Class ETStrategy
        
        ''' <summary>
        ''' It has the same ID and name members as CStrategyName, but the two types differ on the
        ''' wire because their contract names differ.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StrategyID() As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StrategyName() As String
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Owner() As String
    End Class
    
    ''' <summary>
    ''' One position record as exchanged with the service: the fields that SavePosition sends.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="ETPosition", [Namespace]:="http://dravono.com/"),  _
     System.SerializableAttribute()>  _
    Public Class ETPosition
        
        ''' <summary>
        ''' Each member below serializes under its property name, so the property names are the wire
        ''' format. A member the service leaves out stays at its type's default: 0, Nothing or
        ''' Date.MinValue.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StrategyID() As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BrokerName() As String
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AccountName() As String
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Symbol() As String
        
        ''' <summary>
        ''' SymbolType and FundingStyle are 16-bit (Short) codes, and the values they carry are not
        ''' checked here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SymbolType() As Short
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Country() As String
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Exchange() As String
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FundingStyle() As Short
        
        ''' <summary>
        ''' EntryDate and ExitDate are plain Date values serialized as date-times, so an unset date
        ''' goes out as Date.MinValue.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EntryDate() As Date
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ExitDate() As Date
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EntryPrice() As Double
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ExitPrice() As Double
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EntryEquity() As Double
        
        ''' <summary>
        ''' The quantities are Single while prices, equity and P/L are Double, so a quantity keeps
        ''' only about seven significant digits.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CloseableQuantity() As Single
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PendingBuyQuantity() As Single
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PendingSellQuantity() As Single
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LastExecutionPrice() As Double
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CurrentPL() As Double
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RealizedPL() As Double
    End Class
    
    ''' <summary>
    ''' A message contract with IsWrapped false adds no wrapper element, so the Body member's
    ''' element is the direct child of the SOAP body. EditorBrowsable Advanced hides the type from
    ''' the default IntelliSense lists.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetStrategiesResponse
        
        ''' <summary>
        ''' Order 0 puts this element first in the body. Its name and namespace must match the
        ''' response element the service sends, or the element is not read into Body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="GetStrategiesResponse", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.GetStrategiesResponseBody
        
        ''' <summary>
        ''' Leaves Body as Nothing until it is assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Wraps an existing body object, which is stored as a reference and not copied.
        ''' </summary>
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.GetStrategiesResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderRenameStrategyResponse
        
        ''' <summary>
        ''' Same shape as GetStrategiesResponse, for the rename operation's response element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="EliteTraderRenameStrategyResponse", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.EliteTraderRenameStrategyResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.EliteTraderRenameStrategyResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderSaveAccountResponse
        
        ''' <summary>
        ''' The save-account response element, read in the same unwrapped way.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="EliteTraderSaveAccountResponse", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.EliteTraderSaveAccountResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.EliteTraderSaveAccountResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SaveAccountRequest
        
        ''' <summary>
        ''' On the request side the element is named SaveAccount, after the operation, while the
        ''' class is SaveAccountRequest. The body object supplies the element's content.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://dravono.com/", Name:="SaveAccount", Order:=0)>  _
        Public Body As Global.VTBrokerageEngine100.ETWebService.SaveAccountRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Builds a request that is ready to send from a filled body.
        ''' </summary>
        Public Sub New(ByVal Body As Global.VTBrokerageEngine100.ETWebService.SaveAccountRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
End Namespace
