namespace CyveVo {
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(CallbackContract=typeof(ICyveVoPublisherServerCallback), SessionMode=System.ServiceModel.SessionMode.Required)]
    public interface ICyveVoPublisherServer {
        
        [System.ServiceModel.OperationContractAttribute()]
        bool Connect(
                    out string latestAPIVersion, 
                    out string requiredAPIVersion);
        
        [System.ServiceModel.OperationContractAttribute()]
        void ImAlive();
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginLogin(byte[] anNirvanaID, byte[] anPassword, string sUserName, string sProduct, string sProductVersion, string sProtocolVersion, string sOSVersion, string sReserved, System.AsyncCallback oCallback, object oAsyncState);
        
        LoginResult EndLogin(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginGetOpenOrders(System.AsyncCallback oCallback, object oAsyncState);
        
        OpenOrdersResult EndGetOpenOrders(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginGetOpenPositions(System.AsyncCallback oCallback, object oAsyncState);
        
        OpenPositionsResult EndGetOpenPositions(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute()]
        void OrderPlaced(OrderInfo order, bool notifyClients);

        [System.ServiceModel.OperationContractAttribute()]
        void PositionUpdated(PublisherPosition position, bool notifyClients);

        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginUploadSimulation(int strategyId, System.Collections.Generic.List<OrderInfo> orders, System.Collections.Generic.List<PositionInfo> positions, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndUploadSimulation(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginUploadSimulationCompleted(int strategyId, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndUploadSimulationCompleted(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute()]
        void CleanupStrategy(int strategyId, System.DateTime startDate, bool simulationOnly);
        
        [System.ServiceModel.OperationContractAttribute()]
        decimal[] GetLastPrice(TELDAREL.SymbolInfo[] symbols);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginSetClientOpenPositions(
                    System.Collections.Generic.List<string> positionIds, 
                    System.AsyncCallback oCallback, object oAsyncState);
        
        SetClientOpenPositionsResult EndSetClientOpenPositions(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginAddSymbolsInterest(System.Collections.Generic.List<TELDAREL.SymbolInfo> symbols, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndAddSymbolsInterest(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginRemoveSymbolsInterest(System.Collections.Generic.List<TELDAREL.SymbolInfo> symbols, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndRemoveSymbolsInterest(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute()]
        bool Disconnect();

        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginPublishStrategyStarted(string strategy, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndPublishStrategyStarted(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginPublishStrategyFinished(
                    string strategy, 
                    System.DateTime startDate, 
                    System.DateTime endDate, 
                    System.Collections.Generic.List<OrderInfo> clientOrders, 
                    System.Collections.Generic.List<PublisherPosition> clientPositions, 
                    string errors, 
                    System.AsyncCallback oCallback, object oAsyncState);
        
        PublishSystemFinishedResult EndPublishStrategyFinished(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        System.IAsyncResult BeginPublishOrder(OrderInfo order, bool notifyClients, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndPublishOrder(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        System.IAsyncResult BeginPublishPosition(PublisherPosition position, bool notifyClients, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndPublishPosition(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        System.IAsyncResult BeginPublishOrderAndPosition(OrderInfo order, PublisherPosition position, bool notifyClients, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndPublishOrderAndPosition(System.IAsyncResult oResult);
    }
    
    public interface ICyveVoPublisherServerCallback {
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        void Disconnected(string sReason, bool bManualReconnect);
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        void HeartBeat();
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        void DataFieldsChanged(System.Collections.Generic.List<global::TELDAREL.SymbolDataFieldUpdates> updates);
    }
}
