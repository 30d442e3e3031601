using System;
using System.Linq;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.Xml.Serialization;
using TELDAREL;
using DravoNo;
using VTUtility100;

namespace StrategyRunner
{
    /// <summary>
    /// Contains the information associated with a specific product order/fill.
    /// </summary>
    [DataContract()]
    public class PublisherOrder : IComparable
    {
        /// <summary>
        /// Leaves Symbol null, so Key, the descriptions and the comparisons throw until it is set.
        /// </summary>
        public PublisherOrder()
        {
        }

        /// <summary>
        /// The symbol reference is stored as given, not copied.
        /// </summary>
        public PublisherOrder(int strategyId, SymbolInfo symbol)
        {
            try
            {
                this.Symbol = symbol;
                this.StrategyId = strategyId;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }

        /// <summary>
        /// Copies this instance's properties to the supplied order.
        /// </summary>
        public void CopyTo(OrderInfo orderTo)
        {
            // DataXML is not copied. FromLegacySystem is copied here, but it has no DataMember, so
            // a deserialized order always has it false.
            try
            {
                orderTo.StrategyId = this.StrategyId;
                orderTo.PositionId = this.PositionId;
                orderTo.Symbol = this.Symbol;
                orderTo.Index = this.Index;
                orderTo.Date = this.Date;
                orderTo.ExecutionDate = this.ExecutionDate;
                orderTo.ExecutionPrice = this.ExecutionPrice;
                orderTo.StopPrice = this.StopPrice;
                orderTo.LimitPrice = this.LimitPrice;
                orderTo.Action = this.Action;
                orderTo.Type = this.Type;
                orderTo.Event = this.Event;
                orderTo.TIF = this.TIF;
                orderTo.FundingStyle = this.FundingStyle;
                orderTo.Action = this.Action;
                orderTo.Quantity = this.Quantity;
                orderTo.QuantityPerc = this.QuantityPerc;
                orderTo.Equity = this.Equity;
                orderTo.OpeningOrder = this.OpeningOrder;
                orderTo.ClosingOrder = this.ClosingOrder;
                orderTo.LastPrice = this.LastPrice;
                orderTo.FromLegacySystem = this.FromLegacySystem;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
            }
        }

        /// <summary>
        /// Strategy 7, symbol key K, date 2015-03-02 09:30:00 and index 2 give
        /// "7;K;20150302093000;2". Index separates several orders of one strategy, symbol and
        /// second.
        /// </summary>
        public string Key
        {
            get { return this.StrategyId.ToString("0") + ";" + this.Symbol.Key + ";" + this.Date.ToString("yyyyMMddHHmmss") + ";" + this.Index.ToString("0"); }
        }
        /// <summary>
        /// Symbol for which the order has been produced.
        /// </summary>
        [DataMember()]
        public SymbolInfo Symbol { get; set; }

        [DataMember()]
        public string PositionId { get; set; }

        /// <summary>
        /// Strategy that produced the signal.
        /// </summary>
        [DataMember()]
        public int StrategyId { get; set; }

        /// <summary>
        /// Indicates if the order is coming from the pre-v10.0 legacy system.
        /// </summary>
        public bool FromLegacySystem { get; set; }

        /// <summary>
        /// Index of this product order within the vote.
        /// </summary>
        [DataMember()]
        public int Index { get; set; }

        /// <summary>
        /// Indicates if the order is an opening trade (as opposed to a closing trade), according
        /// to the strategy producing the order.
        /// </summary>
        [DataMember()]
        public bool OpeningOrder { get; set; }

        /// <summary>
        /// Indicates if the order is a closing trade (as opposed to an opening trade), according
        /// to the strategy producing the order.
        /// </summary>
        [DataMember()]
        public bool ClosingOrder { get; set; }

        /// <summary>
        /// Product order date specified by the producer.
        /// </summary>
        [DataMember()]
        public DateTime Date { get; set; }

        /// <summary>
        /// Order execution date (time order was filled) specified by the producer (in local time).
        /// If date is not specified, contains DateTime.MinValue.
        /// </summary>
        [DataMember()]
        public DateTime ExecutionDate { get; set; }

        /// <summary>
        /// Order execution price (price product was filled at) specified by the producer.
        /// If price is not specified, contains 0.
        /// </summary>
        [DataMember()]
        public decimal ExecutionPrice { get; set; }

        /// <summary>
        /// Last (current) market price, specified by the producer.
        /// </summary>
        [DataMember()]
        public decimal LastPrice { get; set; }


        /// <summary>
        /// Order stop price specified by the producer.
        /// </summary>
        [DataMember()]
        public decimal StopPrice { get; set; }

        /// <summary>
        /// Order limit price specified by the producer.
        /// </summary>
        [DataMember()]
        public decimal LimitPrice { get; set; }

        /// <summary>
        /// Order action specified by the producer.
        /// </summary>
        [DataMember()]
        public IOrder.enuOrderAction Action { get; set; }

        /// <summary>
        /// Order type specified by the producer.
        /// </summary>
        [DataMember()]
        public IOrder.enuOrderType Type { get; set; }

        /// <summary>
        /// Order information also specified by the producer.
        /// </summary>
        [DataMember()]
        public IOrder.enuOrderEvent Event { get; set; }

        /// <summary>
        /// Order time-in-force, specified by the producer.
        /// </summary>
        [DataMember()]
        public IOrder.enuTimeInForce TIF { get; set; }

        /// <summary>
        /// Number or order shares/contracts specified by the producer.
        /// </summary>
        [DataMember()]
        public int Quantity { get; set; }

        /// <summary>
        /// Percentage of folio th order represents as specified by the producer..
        /// </summary>
        [DataMember()]
        public double QuantityPerc { get; set; }

        [DataMember()]
        public byte FundingStyle { get; set; }


        /// <summary>
        /// Equity specified by the producer.
        /// </summary>
        [DataMember()]
        public decimal Equity { get; set; }


        /// <summary>
        /// Strategy-specific data.
        /// </summary>
        [DataMember()]
        public string DataXML { get; set; }

        /// <summary>
        /// Returns true if this is an entry order (a buy or a short sale).
        /// </summary>
        public bool EntryOrder
        {
            // Only Buy and SellShort count as entries; every other action returns false.
            get
            {
                return (this.Action == IOrder.enuOrderAction.Buy || this.Action == IOrder.enuOrderAction.SellShort); 
            }
        }

        /// <summary>
        /// Writes this object's primary properties in a human-readable string, using a compact format.
        /// </summary>
        public string VeryShortDescription()
        {
            try
            {
                // Fields are separated by ';' without quoting, so a symbol containing ';' makes
                // the line ambiguous.
                return string.Format("{0};{1};{2};{3}",
               this.StrategyId, this.Symbol.Symbol.ToString(), this.Action, this.Date);
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                return "";
            }
        }

        /// <summary>
        /// Writes this object's primary properties in a human-readable string, writing only the symbol name
        /// (useful when the symbol info is displayed separately).
        /// </summary>
        public string ShortDescription()
        {
            try
            {
                return string.Format("StrategyId={0},Symbol={1},OrderDate={2},Action={3},ExecutionDate={4}",
                   this.StrategyId, this.Symbol.Symbol.ToString(), this.Date, this.Action, this.ExecutionDate);
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                return "";
            }
        }

        /// <summary>
        /// Writes the symbol name, local date, action and quantity in a human-readable string,
        /// without the strategy.
        /// </summary>
        public string ShortDescriptionNoStrategy()
        {
            try
            {
                // Substring(3) drops the first three characters of the action name. A name shorter
                // than three characters throws, and the method returns "". ToLocalTime treats a
                // Date of kind Unspecified as UTC and leaves a Local one unchanged.
                return string.Format("{0}, {1}, {2} {3} Shares"
                    , this.Symbol.Symbol.ToString()
                    , this.Date.ToLocalTime()
                    , this.Action.ToString().Substring(3)
                    , this.Quantity);
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                return "";
            }
        }
        
        /// <summary>
        /// Writes this object's primary properties in a human-readable string, including the strategy name.
        /// </summary>
        public string ShortDescription(string strategyName)
        {
            try
            {
                return string.Format("StrategyId={0},StrategyName={1},Symbol={2},OrderDate={3},Action={4},ExecutionDate={5}",
                   this.StrategyId, strategyName, this.Symbol.ToString(), this.Date, this.Action, this.ExecutionDate);
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                return "";
            }
        }

        /// <summary>
        /// Writes this object's primary properties in a human-readable string.
        /// </summary>
        public override string ToString()
        {
            try
            {

                // Writes ClosingOrder, FromLegacySystem and DataXML nowhere, so two orders with
                // the same text can still differ.
                return string.Format("StrategyId={0},{1},Date={2},Index={3},PositionId={4},OpeningOrder={5},ExecutionDate={6},ExecutionPrice={7},LastPrice={8},StopPrice={9},LimitPrice={10},Action={11},Type={12},Event={13},TIF={14},Quantity={15},QuantityPerc={16},FundingStyle={17},Equity={18}",
                    this.StrategyId, this.Symbol.ToString(), this.Date, this.Index, this.PositionId, this.OpeningOrder, this.ExecutionDate, this.ExecutionPrice, this.LastPrice,
                    this.StopPrice, this.LimitPrice, this.Action, this.Type, this.Event, this.TIF, this.Quantity, this.QuantityPerc,
                    this.FundingStyle, this.Equity);
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                return "";
            }
        }

        /// <summary>
        /// Returns a string containing this object's primary properties in a single line.
        /// </summary>
        /// <param name="separator">Character that separates properties.</param>
        /// <returns>String containing this object's primary properties in a single line.</returns>
        public string ToCSV(char separator)
        {
            try
            {
                // Tab-separated output has no quotes. For any other separator, only PositionId is
                // wrapped in double quotes. With ',' an order starts "7,<symbol
                // fields>,<date>,2,"P1",...". Symbol.ToCSV writes its own fields with the same
                // separator.
                string quote = separator == '\t' ? string.Empty : "\"";
                // Dates and decimals use the current culture. A culture that writes ',' inside
                // them makes comma output split at the wrong places.
                string CSVLine = String.Format("{2}{0}{3}{0}{4}{0}{5}{0}{1}{6}{1}{0}{7}{0}{8}{0}{9}{0}{10}{0}{11}{0}{12}{0}{13}{0}{14}{0}{15}{0}{16}{0}{17}{0}{18}{0}{19}{0}{20}",
                    separator, quote, this.StrategyId, this.Symbol.ToCSV(separator), this.Date, this.Index, this.PositionId, this.OpeningOrder, this.ExecutionDate, this.ExecutionPrice, this.LastPrice,
                    this.StopPrice, this.LimitPrice, this.Action, this.Type, this.Event, this.TIF, this.Quantity, this.QuantityPerc,
                    this.FundingStyle, this.Equity);
                return CSVLine;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                return "";
            }
        }

        /// <summary>
        /// Returns a string containing this object's primary properties in a comma-separated line.
        /// </summary>
        /// <returns>String containing this object's primary properties in a comma-separated line.</returns>
        public string ToCSV()
        {
            try
            {
                // Comma-separated, so PositionId is quoted.
                return this.ToCSV(',');
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace, true);
                return "";
            }
        }

        /// <summary>
        /// Compares this object with the specified order, property by property,
        /// returning 0 if all compared properties are identical.
        /// </summary>
        /// <param name="obj">Object to compare this instance to.</param>
        /// <returns>0 if equal.</returns>
        public int CompareTo(object obj)
        {
            // Checks in this order: symbol, strategy, index, date, execution date, then prices,
            // order attributes, quantities, equity, flags and last price. The first difference
            // decides the result. A failed cast or a null Symbol is logged and returns 0, so the
            // objects count as equal.
            try
            {
                PublisherOrder orderInfo = (PublisherOrder)obj;
                int result;

                result = this.Symbol.CompareTo(orderInfo.Symbol);
                if (result != 0) return result;
                result = this.StrategyId.CompareTo(orderInfo.StrategyId);
                if (result != 0) return result;
                result = this.Index.CompareTo(orderInfo.Index);
                if (result != 0) return result;
                result = this.Date.CompareTo(orderInfo.Date);
                if (result != 0) return result;
                result = this.ExecutionDate.CompareTo(orderInfo.ExecutionDate);
                if (result != 0) return result;
                result = this.ExecutionPrice.CompareTo(orderInfo.ExecutionPrice);
                if (result != 0) return result;
                result = this.StopPrice.CompareTo(orderInfo.StopPrice);
                if (result != 0) return result;
                result = this.LimitPrice.CompareTo(orderInfo.LimitPrice);
                if (result != 0) return result;
                result = this.Action.CompareTo(orderInfo.Action);
                if (result != 0) return result;
                result = this.Type.CompareTo(orderInfo.Type);
                if (result != 0) return result;
                result = this.Event.CompareTo(orderInfo.Event);
                if (result != 0) return result;
                result = this.TIF.CompareTo(orderInfo.TIF);
                if (result != 0) return result;
                result = this.FundingStyle.CompareTo(orderInfo.FundingStyle);
                if (result != 0) return result;
                result = this.Action.CompareTo(orderInfo.Action); 
                if (result != 0) return result;
                result = this.Quantity.CompareTo(orderInfo.Quantity);
                if (result != 0) return result;
                result = this.QuantityPerc.CompareTo(orderInfo.QuantityPerc); 
                if (result != 0) return result;
                result = this.Equity.CompareTo(orderInfo.Equity); 
                if (result != 0) return result;
                result = this.OpeningOrder.CompareTo(orderInfo.OpeningOrder);
                if (result != 0) return result;
                result = this.ClosingOrder.CompareTo(orderInfo.ClosingOrder);
                if (result != 0) return result;
                result = this.LastPrice.CompareTo(orderInfo.LastPrice);
                if (result != 0) return result;
                return 0;
            }
            catch (Exception e)
            {
                modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
                return 0;
            }
        }

        /// <summary>
        /// Same as CompareTo, but excludes the usually irrelevant time component of Date and ExecutionDate
        /// </summary>
        public int CompareTo_BasicInfo(object obj, bool daily, int numDecimals)
        {
            // Loosens CompareTo. With daily, only the calendar day of Date counts; otherwise the
            // full Date is compared. ExecutionDate is always cut to the minute. Prices are rounded
            // to numDecimals with midpoints away from zero: with 3 decimals, 1.2345 and 1.2349
            // both become 1.235 and compare equal. QuantityPerc, Equity, OpeningOrder,
            // ClosingOrder and LastPrice are ignored. A numDecimals outside 0 to 28 makes
            // Math.Round throw, and the method then returns 0.
            try
            {
                PublisherOrder orderInfo = (PublisherOrder)obj;
                int result;

                result = this.Symbol.CompareTo(orderInfo.Symbol);
                if (result != 0) return result;
                result = this.StrategyId.CompareTo(orderInfo.StrategyId);
                if (result != 0) return result;
                result = this.Index.CompareTo(orderInfo.Index);
                if (result != 0) return result;
                // The date part drops the time but keeps the Kind-free tick value, so the same
                // instant stored as UTC and as local time can fall on different days.
                if (daily)
                {
                    result = this.Date.Date.CompareTo(orderInfo.Date.Date);
                    if (result != 0) return result;
                }
                else
                {
                    result = this.Date.CompareTo(orderInfo.Date);
                    if (result != 0) return result;
                }
                result = this.RoundDateToMinute(this.ExecutionDate).CompareTo(this.RoundDateToMinute(orderInfo.ExecutionDate));
                if (result != 0) return result;
                result = Math.Round(this.ExecutionPrice, numDecimals, MidpointRounding.AwayFromZero).CompareTo(Math.Round(orderInfo.ExecutionPrice, numDecimals, MidpointRounding.AwayFromZero));
                if (result != 0) return result;
                result = Math.Round(this.StopPrice, numDecimals, MidpointRounding.AwayFromZero).CompareTo(Math.Round(orderInfo.StopPrice, numDecimals, MidpointRounding.AwayFromZero));
                if (result != 0) return result;
                result = Math.Round(this.LimitPrice, numDecimals, MidpointRounding.AwayFromZero).CompareTo(Math.Round(orderInfo.LimitPrice, numDecimals, MidpointRounding.AwayFromZero));
                if (result != 0) return result;
                result = this.Action.CompareTo(orderInfo.Action);
                if (result != 0) return result;
                result = this.Type.CompareTo(orderInfo.Type);
                if (result != 0) return result;
                result = this.Event.CompareTo(orderInfo.Event);
                if (result != 0) return result;
                result = this.TIF.CompareTo(orderInfo.TIF);
                if (result != 0) return result;
                result = this.FundingStyle.CompareTo(orderInfo.FundingStyle);
                if (result != 0) return result;
                result = this.Action.CompareTo(orderInfo.Action);
                if (result != 0) return result;
                result = this.Quantity.CompareTo(orderInfo.Quantity);
                if (result != 0) return result;
                return 0;
            }
            catch (Exception e)
            {
                modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
                return 0;
            }
        }

        /// <summary>
        /// Compares only the key properties: strategy, symbol, date and index.
        /// </summary>
        public int CompareTo_Key(object obj)
        {
            // Compares strategy before symbol, unlike CompareTo, so sorting with this gives a
            // different order. A failed cast is logged and returns 0.
            try
            {
                PublisherOrder orderInfo = (PublisherOrder)obj;
                int result;

                result = this.StrategyId.CompareTo(orderInfo.StrategyId);
                if (result != 0) return result;
                result = this.Symbol.CompareTo(orderInfo.Symbol);
                if (result != 0) return result;
                result = this.Date.CompareTo(orderInfo.Date);
                if (result != 0) return result;
                result = this.Index.CompareTo(orderInfo.Index);
                if (result != 0) return result;
                return 0;
            }
            catch (Exception e)
            {
                modOTError.LogError(e, e.GetHashCode(), e.Message, e.StackTrace, true);
                return 0;
            }
        }

        /// <summary>
        /// Truncates, does not round: 09:30:59.900 becomes 09:30:00. The result has Kind
        /// Unspecified, which DateTime comparison ignores.
        /// </summary>
        private DateTime RoundDateToMinute(DateTime date)
        {
            return new DateTime(date.Year, date.Month, date.Day, date.Hour, date.Minute, 0);
        }
    }
}
