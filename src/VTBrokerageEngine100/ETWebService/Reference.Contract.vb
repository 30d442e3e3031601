' Describes a SOAP service to WCF so a client can call it: the interface lists each remote
' operation, and its attributes fix the SOAP action each call sends and the XML namespace its
' messages use. Every operation takes one request object and returns one response object, so
' inputs and outputs travel inside those wrapper types rather than as separate parameters. Many
' operations come in pairs, one with an EliteTrader prefix and one without, and each member of a
' pair has its own action; nothing in the contract ties the two together. The closing enum is a
' data contract for upload states that messages can carry.
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Xml.Serialization

Namespace ETWebService
    
    ''' <summary>
    ''' ConfigurationName is the name an endpoint's contract setting in configuration must match, so
    ''' renaming the interface leaves it unchanged while editing this string breaks that lookup. The
    ''' namespace given here is the one the operations' messages are written in, and it must equal
    ''' the one the server expects.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute([Namespace]:="http://dravono.com/", ConfigurationName:="ETWebService.ETWebServiceSoap"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Interface ETWebServiceSoap
        
        ''' <summary>
        ''' Each Action is the contract namespace followed by the operation name; the server
        ''' dispatches on it, so it must match the server's SOAP action exactly or the call is
        ''' rejected. A ReplyAction of "*" makes the client accept the reply whatever action header
        ''' it carries. Every operation in this interface follows both rules.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/EliteTraderNewStrategy", ReplyAction:="*")>  _
        Function EliteTraderNewStrategy(ByVal request As VTBrokerageEngine100.ETWebService.EliteTraderNewStrategyRequest) As VTBrokerageEngine100.ETWebService.EliteTraderNewStrategyResponse
        
        ''' <summary>
        ''' The unprefixed NewStrategy sends its own action, so it reaches a different server
        ''' operation than EliteTraderNewStrategy even though both create strategies by name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/NewStrategy", ReplyAction:="*")>  _
        Function NewStrategy(ByVal request As VTBrokerageEngine100.ETWebService.NewStrategyRequest) As VTBrokerageEngine100.ETWebService.NewStrategyResponse
        
        ''' <summary>
        ''' Which of the two name lookups is called decides the action sent; the client chooses by
        ''' calling one method or the other, not by a flag in the request.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/EliteTraderGetStrategyNames", ReplyAction:="*")>  _
        Function EliteTraderGetStrategyNames(ByVal request As VTBrokerageEngine100.ETWebService.EliteTraderGetStrategyNamesRequest) As VTBrokerageEngine100.ETWebService.EliteTraderGetStrategyNamesResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/GetStrategyNames", ReplyAction:="*")>  _
        Function GetStrategyNames(ByVal request As VTBrokerageEngine100.ETWebService.GetStrategyNamesRequest) As VTBrokerageEngine100.ETWebService.GetStrategyNamesResponse
        
        ''' <summary>
        ''' Strategy retrieval has three forms here: prefixed, unprefixed, and the lookup by
        ''' strategy ID below, which has no prefixed counterpart in this contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/EliteTraderGetStrategies", ReplyAction:="*")>  _
        Function EliteTraderGetStrategies(ByVal request As VTBrokerageEngine100.ETWebService.EliteTraderGetStrategiesRequest) As VTBrokerageEngine100.ETWebService.EliteTraderGetStrategiesResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/GetStrategies", ReplyAction:="*")>  _
        Function GetStrategies(ByVal request As VTBrokerageEngine100.ETWebService.GetStrategiesRequest) As VTBrokerageEngine100.ETWebService.GetStrategiesResponse
        
        ''' <summary>
        ''' The only strategy operation keyed by ID rather than by the prefixed/unprefixed split; it
        ''' stands alone.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/GetStrategiesByStrategyID", ReplyAction:="*")>  _
        Function GetStrategiesByStrategyID(ByVal request As VTBrokerageEngine100.ETWebService.GetStrategiesByStrategyIDRequest) As VTBrokerageEngine100.ETWebService.GetStrategiesByStrategyIDResponse
        
        ''' <summary>
        ''' Rename keeps the same pairing pattern, with a separate action for each form.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/EliteTraderRenameStrategy", ReplyAction:="*")>  _
        Function EliteTraderRenameStrategy(ByVal request As VTBrokerageEngine100.ETWebService.EliteTraderRenameStrategyRequest) As VTBrokerageEngine100.ETWebService.EliteTraderRenameStrategyResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/RenameStrategy", ReplyAction:="*")>  _
        Function RenameStrategy(ByVal request As VTBrokerageEngine100.ETWebService.RenameStrategyRequest) As VTBrokerageEngine100.ETWebService.RenameStrategyResponse
        
        ''' <summary>
        ''' Account saves come as a prefixed and an unprefixed operation, each dispatched on its own
        ''' action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/EliteTraderSaveAccount", ReplyAction:="*")>  _
        Function EliteTraderSaveAccount(ByVal request As VTBrokerageEngine100.ETWebService.EliteTraderSaveAccountRequest) As VTBrokerageEngine100.ETWebService.EliteTraderSaveAccountResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/SaveAccount", ReplyAction:="*")>  _
        Function SaveAccount(ByVal request As VTBrokerageEngine100.ETWebService.SaveAccountRequest) As VTBrokerageEngine100.ETWebService.SaveAccountResponse
        
        ''' <summary>
        ''' Position saves follow the same pair pattern as account saves above.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/EliteTraderSavePosition", ReplyAction:="*")>  _
        Function EliteTraderSavePosition(ByVal request As VTBrokerageEngine100.ETWebService.EliteTraderSavePositionRequest) As VTBrokerageEngine100.ETWebService.EliteTraderSavePositionResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/SavePosition", ReplyAction:="*")>  _
        Function SavePosition(ByVal request As VTBrokerageEngine100.ETWebService.SavePositionRequest) As VTBrokerageEngine100.ETWebService.SavePositionResponse
        
        ''' <summary>
        ''' Here the prefixed operation ends in 3 while its counterpart below is plain SaveOrder, so
        ''' the two names differ by more than the prefix; both action strings must stay exactly as
        ''' written for dispatch to work.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/EliteTraderSaveOrder3", ReplyAction:="*")>  _
        Function EliteTraderSaveOrder3(ByVal request As VTBrokerageEngine100.ETWebService.EliteTraderSaveOrder3Request) As VTBrokerageEngine100.ETWebService.EliteTraderSaveOrder3Response
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/SaveOrder", ReplyAction:="*")>  _
        Function SaveOrder(ByVal request As VTBrokerageEngine100.ETWebService.SaveOrderRequest) As VTBrokerageEngine100.ETWebService.SaveOrderResponse
        
        ''' <summary>
        ''' UploadStatus has no prefixed twin; its action is simply the operation name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/UploadStatus", ReplyAction:="*")>  _
        Function UploadStatus(ByVal request As VTBrokerageEngine100.ETWebService.UploadStatusRequest) As VTBrokerageEngine100.ETWebService.UploadStatusResponse
        
        ''' <summary>
        ''' Open-position verification is offered in both forms, and LostOpenPositions below only in
        ''' the unprefixed one.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/EliteTraderVerifyOpenPositions", ReplyAction:="*")>  _
        Function EliteTraderVerifyOpenPositions(ByVal request As VTBrokerageEngine100.ETWebService.EliteTraderVerifyOpenPositionsRequest) As VTBrokerageEngine100.ETWebService.EliteTraderVerifyOpenPositionsResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/VerifyOpenPositions", ReplyAction:="*")>  _
        Function VerifyOpenPositions(ByVal request As VTBrokerageEngine100.ETWebService.VerifyOpenPositionsRequest) As VTBrokerageEngine100.ETWebService.VerifyOpenPositionsResponse
        
        ''' <summary>
        ''' Only an unprefixed form exists for this operation in the contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/LostOpenPositions", ReplyAction:="*")>  _
        Function LostOpenPositions(ByVal request As VTBrokerageEngine100.ETWebService.LostOpenPositionsRequest) As VTBrokerageEngine100.ETWebService.LostOpenPositionsResponse
        
        ''' <summary>
        ''' Trade counts come in three kinds, each with a prefixed and an unprefixed operation:
        ''' counts of a funding style, counts not of that style, and totals, giving six count
        ''' operations in all.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/EliteTraderStrategyTradeCountOfFundingStyle", ReplyAction:="*")>  _
        Function EliteTraderStrategyTradeCountOfFundingStyle(ByVal request As VTBrokerageEngine100.ETWebService.EliteTraderStrategyTradeCountOfFundingStyleRequest) As VTBrokerageEngine100.ETWebService.EliteTraderStrategyTradeCountOfFundingStyleResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/StrategyTradeCountOfFundingStyle", ReplyAction:="*")>  _
        Function StrategyTradeCountOfFundingStyle(ByVal request As VTBrokerageEngine100.ETWebService.StrategyTradeCountOfFundingStyleRequest) As VTBrokerageEngine100.ETWebService.StrategyTradeCountOfFundingStyleResponse
        
        ''' <summary>
        ''' The "NotOf" pair has actions that differ from the "Of" pair only by the word Not, so a
        ''' typo in either string silently sends the call to the other operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/EliteTraderStrategyTradeCountNotOfFundingStyle", ReplyAction:="*")>  _
        Function EliteTraderStrategyTradeCountNotOfFundingStyle(ByVal request As VTBrokerageEngine100.ETWebService.EliteTraderStrategyTradeCountNotOfFundingStyleRequest) As VTBrokerageEngine100.ETWebService.EliteTraderStrategyTradeCountNotOfFundingStyleResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/StrategyTradeCountNotOfFundingStyle", ReplyAction:="*")>  _
        Function StrategyTradeCountNotOfFundingStyle(ByVal request As VTBrokerageEngine100.ETWebService.StrategyTradeCountNotOfFundingStyleRequest) As VTBrokerageEngine100.ETWebService.StrategyTradeCountNotOfFundingStyleResponse
        
        ''' <summary>
        ''' Total counts close the group of six; as with the others, the request type alone carries
        ''' the inputs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/EliteTraderStrategyTotalTradeCount", ReplyAction:="*")>  _
        Function EliteTraderStrategyTotalTradeCount(ByVal request As VTBrokerageEngine100.ETWebService.EliteTraderStrategyTotalTradeCountRequest) As VTBrokerageEngine100.ETWebService.EliteTraderStrategyTotalTradeCountResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/StrategyTotalTradeCount", ReplyAction:="*")>  _
        Function StrategyTotalTradeCount(ByVal request As VTBrokerageEngine100.ETWebService.StrategyTotalTradeCountRequest) As VTBrokerageEngine100.ETWebService.StrategyTotalTradeCountResponse
        
        ''' <summary>
        ''' Uploading a simulation has only an unprefixed form, while deleting simulation records
        ''' below has both forms.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/UploadSimulation", ReplyAction:="*")>  _
        Function UploadSimulation(ByVal request As VTBrokerageEngine100.ETWebService.UploadSimulationRequest) As VTBrokerageEngine100.ETWebService.UploadSimulationResponse
        
        ''' <summary>
        ''' The prefixed delete and the plain delete below use separate actions and separate request
        ''' types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/EliteTraderDeleteSimulationRecords", ReplyAction:="*")>  _
        Function EliteTraderDeleteSimulationRecords(ByVal request As VTBrokerageEngine100.ETWebService.EliteTraderDeleteSimulationRecordsRequest) As VTBrokerageEngine100.ETWebService.EliteTraderDeleteSimulationRecordsResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/DeleteSimulationRecords", ReplyAction:="*")>  _
        Function DeleteSimulationRecords(ByVal request As VTBrokerageEngine100.ETWebService.DeleteSimulationRecordsRequest) As VTBrokerageEngine100.ETWebService.DeleteSimulationRecordsResponse
        
        ''' <summary>
        ''' The subscription-related operations from here to the end of the interface have no
        ''' prefixed forms.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/SubscribedOpenPositionOrders", ReplyAction:="*")>  _
        Function SubscribedOpenPositionOrders(ByVal request As VTBrokerageEngine100.ETWebService.SubscribedOpenPositionOrdersRequest) As VTBrokerageEngine100.ETWebService.SubscribedOpenPositionOrdersResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/SubscribedOrders", ReplyAction:="*")>  _
        Function SubscribedOrders(ByVal request As VTBrokerageEngine100.ETWebService.SubscribedOrdersRequest) As VTBrokerageEngine100.ETWebService.SubscribedOrdersResponse
        
        ''' <summary>
        ''' OpenPositions is the one position listing here whose name lacks the Subscribed prefix.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/OpenPositions", ReplyAction:="*")>  _
        Function OpenPositions(ByVal request As VTBrokerageEngine100.ETWebService.OpenPositionsRequest) As VTBrokerageEngine100.ETWebService.OpenPositionsResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/SubscribedOpenPositions", ReplyAction:="*")>  _
        Function SubscribedOpenPositions(ByVal request As VTBrokerageEngine100.ETWebService.SubscribedOpenPositionsRequest) As VTBrokerageEngine100.ETWebService.SubscribedOpenPositionsResponse
        
        ''' <summary>
        ''' Closed positions for subscriptions mirror the open-position call above with its own
        ''' action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/SubscribedClosedPositions", ReplyAction:="*")>  _
        Function SubscribedClosedPositions(ByVal request As VTBrokerageEngine100.ETWebService.SubscribedClosedPositionsRequest) As VTBrokerageEngine100.ETWebService.SubscribedClosedPositionsResponse
        
        ''' <summary>
        ''' The last operation of the contract; any operation added after it needs the same
        ''' OperationContract attribute, or WCF will not expose the method.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://dravono.com/Subscriptions", ReplyAction:="*")>  _
        Function Subscriptions(ByVal request As VTBrokerageEngine100.ETWebService.SubscriptionsRequest) As VTBrokerageEngine100.ETWebService.SubscriptionsResponse
    End Interface
    
    ''' <summary>
    ''' The enum is a WCF data contract named eUploadStatus in the service namespace. Members are
    ''' written on the wire by name, not by number, so renaming a member changes the XML text, and a
    ''' value the other side does not define fails deserialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="eUploadStatus", [Namespace]:="http://dravono.com/")>  _
    Public Enum eUploadStatus As Integer
        
        ''' <summary>
        ''' Complete is 0, the default of any enum variable or field not set, so an unassigned
        ''' status is sent as Complete.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Complete = 0
        
        ''' <summary>
        ''' Each member carries EnumMember, which is what lets WCF serialize it; a member without
        ''' that attribute could not be sent.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Uploading = 1
        
        ''' <summary>
        ''' The numbers 0 to 3 stay local; only the names cross the wire, so renumbering does not
        ''' change messages but renaming does.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Pause = 2
        
        ''' <summary>
        ''' Abort is the highest of the four members.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Abort = 3
    End Enum
End Namespace
