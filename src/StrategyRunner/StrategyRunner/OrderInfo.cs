using System;
using System.Runtime.Serialization;
using DravoNo;
using TELDAREL;

namespace StrategyRunner
{
    /// <summary>
    /// An order of a strategy as the server hands it to subscribers (a strategy's opening and
    /// closing orders); PublisherOrder.CopyTo fills it from a published order.
    /// </summary>
    [DataContract()]
    public class OrderInfo
    {
        [DataMember()]
        public SymbolInfo Symbol { get; set; }

        [DataMember()]
        public string PositionId { get; set; }

        [DataMember()]
        public int StrategyId { get; set; }

        /// <summary>
        /// Not a DataMember, as in PublisherOrder: it arrives false on the receiving side.
        /// </summary>
        public bool FromLegacySystem { get; set; }

        [DataMember()]
        public int Index { get; set; }

        [DataMember()]
        public bool OpeningOrder { get; set; }

        [DataMember()]
        public bool ClosingOrder { get; set; }

        [DataMember()]
        public DateTime Date { get; set; }

        [DataMember()]
        public DateTime ExecutionDate { get; set; }

        [DataMember()]
        public decimal ExecutionPrice { get; set; }

        [DataMember()]
        public decimal LastPrice { get; set; }

        [DataMember()]
        public decimal StopPrice { get; set; }

        [DataMember()]
        public decimal LimitPrice { get; set; }

        [DataMember()]
        public IOrder.enuOrderAction Action { get; set; }

        [DataMember()]
        public IOrder.enuOrderType Type { get; set; }

        [DataMember()]
        public IOrder.enuOrderEvent Event { get; set; }

        [DataMember()]
        public IOrder.enuTimeInForce TIF { get; set; }

        [DataMember()]
        public int Quantity { get; set; }

        [DataMember()]
        public double QuantityPerc { get; set; }

        [DataMember()]
        public byte FundingStyle { get; set; }

        [DataMember()]
        public decimal Equity { get; set; }
    }
}
