namespace CyveVo {
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(CallbackContract=typeof(ICyveVoServerCallback), SessionMode=System.ServiceModel.SessionMode.Required)]
    public interface ICyveVoServer {
        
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
        void PositionUpdated(PositionInfo position, bool notifyClients);

        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginUploadSimulation(int strategyId, System.Collections.Generic.List<OrderInfo> orders, System.Collections.Generic.List<PositionInfo> positions, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndUploadSimulation(System.IAsyncResult oResult);
        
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
        System.IAsyncResult BeginSaveConnectionSettings(string connectionXml, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndSaveConnectionSettings(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginSaveTradeSettings(string settingsXml, System.AsyncCallback oCallback, object oAsyncState);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginSaveAccountVersion(string settingsXml, System.AsyncCallback oCallback, object oAsyncState);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginSaveLastCloseUnmanaged(string settingsXml, System.AsyncCallback oCallback, object oAsyncState);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginSaveLastReport(string settingsXml, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndSaveTradeSettings(System.IAsyncResult oResult);
        
        LoadAccountResult EndSaveAccountVersion(System.IAsyncResult oResult);
        
        LoadAccountResult EndSaveLastCloseUnmanaged(System.IAsyncResult oResult);
        
        LoadAccountResult EndSaveLastReport(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginSavePreferences(string settingsXml, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndSavePreferences(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginSaveBrokerLink(string brokerLinkXml, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndSaveBrokerLink(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginSaveConnectionStatus(string statusXml, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndSaveConnectionStatus(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginSaveTradeStatus(string statusXml, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndSaveTradeStatus(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginSaveTradeHistory(string historyXml, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndSaveTradeHistory(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginSaveClosedTrade(string tradeXml, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndSaveClosedTrade(System.IAsyncResult oResult);

        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginTrackExecutedOrder(string orderXml, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndTrackExecutedOrder(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginTrackClosedTrade(string orderXml, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndTrackClosedTrade(System.IAsyncResult oResult);

        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginDeleteTradeHistory(string historyXml, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndDeleteTradeHistory(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginDeleteClosedTrade(string historyXml, System.AsyncCallback oCallback, object oAsyncState);
        
        CyveVoResult EndDeleteClosedTrade(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginUpdateBrokerInfo(string brokerInfoXml, System.AsyncCallback oCallback, object oAsyncState);
        
        UpdateBrokerInfoResult EndUpdateBrokerInfo(System.IAsyncResult oResult);

        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginLoadConnectionSettings(string sUserID, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndLoadConnectionSettings(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginLoadTradeSettings(int nAccountID, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndLoadTradeSettings(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginLoadPreferences(int nAccountID, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndLoadPreferences(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginLoadBrokerLink(int nAccountID, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndLoadBrokerLink(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginLoadTradeStatus(int nAccountID, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndLoadTradeStatus(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginLoadTradeHistory(int nAccountID, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndLoadTradeHistory(System.IAsyncResult oResult);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        System.IAsyncResult BeginLoadClosedTrades(int nAccountID, System.AsyncCallback oCallback, object oAsyncState);
        
        LoadAccountResult EndLoadClosedTrades(System.IAsyncResult oResult);
    }
    
    public interface ICyveVoServerCallback {
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        void OrderPlaced(OrderInfo order);
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        void PositionUpdated(PositionInfo position);
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        void Disconnected(string sReason, bool bManualReconnect);
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        void HeartBeat();

        [System.ServiceModel.OperationContractAttribute(IsOneWay=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        void DataFieldsChanged(System.Collections.Generic.List<global::TELDAREL.SymbolDataFieldUpdates> updates);

        [System.ServiceModel.OperationContractAttribute(IsOneWay=true)]
        [System.ServiceModel.DataContractFormatAttribute()]
        void AccountUpdated(AccountInfo account);
    }
    
    public enum enuLoginInfo : int {
        
        enuNirvanaID = 0,
        
        enuPassword = 1,
        
        enuBoth = 2,
    }
}
