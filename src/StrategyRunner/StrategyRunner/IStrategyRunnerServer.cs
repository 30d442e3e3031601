using System;
using System.Collections.Generic;
using System.ServiceModel;

using TELDAREL;

namespace StrategyRunner
{
    #region Declarations

    [ServiceContract(CallbackContract = typeof(IStrategyRunnerServerCallback), SessionMode = SessionMode.Required)]
    [System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "3.0.0.0")]
    public interface IStrategyRunnerServer
    {
        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        IAsyncResult BeginLogin(byte[] anNirvanaID, byte[] anPassword, String sUserName, String sProduct, String sProductVersion, String sAPIVersion, String sProtocolVersion, String sOSVersion,
            bool fillStrategyData, String sReserved, AsyncCallback oCallback, Object oAsyncState);

        [OperationContract]
        void Logout();

        LoginResult EndLogin(IAsyncResult oResult);

        [OperationContract()]
        void ImAlive();

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        IAsyncResult BeginUploadStrategy(string xmlStrategyInfo, string symbols, AsyncCallback oCallback, Object oAsyncState);

        StrategyRunnerResult EndUploadStrategy(IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        IAsyncResult BeginGetStrategyData(int strategyId, DateTime lastUpdated, bool subscribeToUpdates, string reserved, AsyncCallback oCallback, Object oAsyncState);

        StrategyDataResult EndGetStrategyData(IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        IAsyncResult BeginSubscribeToStrategyUpdates(int strategyId, string reserved, AsyncCallback callback, Object asyncState);

        StrategyRunnerResult EndSubscribeToStrategyUpdates(IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        IAsyncResult BeginUnsubscribeFromStrategyUpdates(int strategyId, AsyncCallback callback, Object asyncState);

        StrategyRunnerResult EndUnsubscribeFromStrategyUpdates(IAsyncResult oResult);

        [OperationContract]
        void CleanupSystem(int strategyId, DateTime startDate, bool simulationOnly);

        [OperationContract]
        decimal[] GetLastPrice(TELDAREL.SymbolInfo[] symbols);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        IAsyncResult BeginAddSymbolsInterest(System.Collections.Generic.List<SymbolInfo> symbols, AsyncCallback oCallback, Object oAsyncState);
        StrategyRunnerResult EndAddSymbolsInterest(IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        IAsyncResult BeginRemoveSymbolsInterest(System.Collections.Generic.List<SymbolInfo> symbols, AsyncCallback oCallback, Object oAsyncState);
        StrategyRunnerResult EndRemoveSymbolsInterest(IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        IAsyncResult BeginGetSymbolLists(AsyncCallback oCallback, Object oAsyncState);
        SymbolListsResult EndGetSymbolLists(IAsyncResult oResult);

        [OperationContract]
        bool Disconnect();


        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        IAsyncResult BeginUnsubscribeFromStrategiesUpdates(System.Collections.Generic.List<Int32> strategies, AsyncCallback callback, Object asyncState);

        StrategyRunnerResult EndUnsubscribeFromStrategiesUpdates(IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        IAsyncResult BeginSubscribeToStrategiesUpdates(System.Collections.Generic.List<Int32> strategies, string reserved, AsyncCallback callback, Object asyncState);

        StrategyRunnerResult EndSubscribeToStrategiesUpdates(IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        [DataContractFormat]
        IAsyncResult BeginGetVoteLine(int strategyId, SymbolInfo symbol, int periodicity, int compression, string requestInfo, AsyncCallback callback, Object asyncState);

        VoteLineResult EndGetVoteLine(IAsyncResult oResult);
        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginPublishOrder(PublisherOrder order, bool historical, bool notifyClients, AsyncCallback oCallback, Object oAsyncState);
        StrategyRunnerResult EndPublishOrder(IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginPublishPosition(PublisherPosition position, bool historical, bool notifyClients, AsyncCallback oCallback, Object oAsyncState);
        StrategyRunnerResult EndPublishPosition(IAsyncResult oResult);

        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginPublishOrderAndPosition(PublisherOrder order, PublisherPosition position, bool historical, bool notifyClients, AsyncCallback oCallback, Object oAsyncState);
        StrategyRunnerResult EndPublishOrderAndPosition(IAsyncResult oResult);


        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginPublishSystemStarted(int systemId, AsyncCallback callback, Object asyncState);
        StrategyRunnerResult EndPublishSystemStarted(IAsyncResult result);


        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginPublishSystemFinished(int systemId, DateTime startDate, DateTime endDate, List<PublisherOrder> todayOrders, List<PublisherPosition> todayPositions, string errors, AsyncCallback callback, Object asyncState);
        PublishSystemFinishedResult EndPublishSystemFinished(IAsyncResult result);

        [OperationContract]
        bool SupportsSymbol(string symbol, int symbolType);

        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginCheckOpenPositions(List<int> systemIds, List<PublisherPosition> clientOpenPositions, List<PublisherOrder> clientLiveOrders, AsyncCallback callback, Object asyncState);
        CheckOpenPositionsResult EndCheckOpenPositions(IAsyncResult result);


        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginClosePositions(List<PublisherPosition> openPositions, AsyncCallback callback, Object asyncState);
        StrategyRunnerResult EndClosePositions(IAsyncResult result);
    }

    public interface IStrategyRunnerServerCallback
    {
        [OperationContract(IsOneWay = true)]
        [DataContractFormat]
        void AdminMessage(String sMessage, String format, int displayMode);

        [OperationContract(IsOneWay = true), DataContractFormat]
        void Disconnected(String sReason, bool bManualReconnect);

        [OperationContract(IsOneWay = true), DataContractFormat]
        void HeartBeat();

        [OperationContract(IsOneWay = true), DataContractFormat]
        void DataFieldsChanged(System.Collections.Generic.List<TELDAREL.SymbolDataFieldUpdates> updates);

        [OperationContract(IsOneWay = true), DataContractFormat]
        void AccountUpdated(AccountInfo account);

        [OperationContract(IsOneWay = true), DataContractFormat]
        void StrategyUpdated(StrategyInfo strategy);

        [OperationContract(IsOneWay = true), DataContractFormat]
        void StrategyAdded(StrategyInfo strategy);

        [OperationContract(IsOneWay = true), DataContractFormat]
        void StrategyRemoved(int strategyId);

        [OperationContract(IsOneWay = true), DataContractFormat]
        void StrategyStatusChanged(int strategyId, String status, String details);

        [OperationContract(IsOneWay = true), DataContractFormat]
        void StrategyRunProgress(int strategyId, float progress);
    }

    #endregion
}
