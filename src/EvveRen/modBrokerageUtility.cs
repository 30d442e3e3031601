namespace EvveRen
{
    /// <summary>What the brokerage user interfaces share.</summary>
    public static class modBrokerageUtility
    {
        /// <summary>
        /// Where a trade is entered or edited: the Quick Trade window, the Trade Manager (by its
        /// tabs) or the trade plan editor.
        /// </summary>
        public enum enuTradeInterface
        {
            QuickTrade = 0,
            TradeManager = 1,
            TradePlans = 2,
            TradeLogTab = 3,
            OptionFinderTab = 4,
            SessionTab = 5,
            taESignal = 6,
            // Names the other files use for the members above
            Quick = QuickTrade,
            Manager = TradeManager,
            ManagerTab = TradeManager,
            TradePlanTab = TradePlans,
            Option = OptionFinderTab
        }
    }
}
